/*
 * Snapshot of a SOM server: Online or Offline, and a start time.
 */
using System;

public interface ISOMServerStatus
{
	SOMServerStatusEnum Status { get; }
	DateTime StartTime { get; }
}
