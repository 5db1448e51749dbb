/// <summary>
/// Connected and Disconnected are aliases sharing the values of Online and Offline.
/// </summary>
public enum SOMServerStatusEnum
{
	Online,
	Offline,
	Connected = Online, Disconnected = Offline
}
