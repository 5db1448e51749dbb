/// <summary>
/// Queries the SOM server for status, level, edition, log path and start-up time.
/// </summary>
public interface ISOMStatusProvider
{
	ISOMServerStatus GetSOMStatusPollResponse();
	ServerLevel GetSOMServerLevel();
	ServerEdition GetSOMServerEdition();
	string GetServerLogPath();
	string GetSOMStartUpTime();
}
