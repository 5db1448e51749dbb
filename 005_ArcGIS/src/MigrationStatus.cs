/// <summary>
/// Summary description for MigrationStatus
/// </summary>
public enum MigrationStatus
{
	None,
	MigrationRequired,
	NotCompleted = MigrationRequired
}
