public enum SOMServerStatusEnum
{
	Online,
	Offline
}
