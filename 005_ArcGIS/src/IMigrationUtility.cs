/// <summary>
/// Summary description for IMigrationUtility
/// </summary>
public interface IMigrationUtility
{
	MigrationStatus GetMigrationStatus();
	void PerformMigration();

}
