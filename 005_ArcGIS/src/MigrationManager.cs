/*
 * Finds a type named MigrationUtility by reflection on first need, caches one instance statically
 * and forwards status and migration calls to it; if none is found, status is None and migration
 * does nothing.
 */
using System;
public class MigrationManager
{
	private static IMigrationUtility _migrationUtility = null;
	public static MigrationStatus GetMigrationStatus()
	{
		MigrationStatus status = MigrationStatus.None;
		IMigrationUtility migrationUtility = GetMigrationUtility();

		if (migrationUtility != null)
			status = migrationUtility.GetMigrationStatus();

		return status;
	}

	public static void PerformMigration()
	{
		IMigrationUtility migrationUtility = GetMigrationUtility();

		if (migrationUtility != null)
			migrationUtility.PerformMigration();
	}

	private static IMigrationUtility GetMigrationUtility()
	{
		if (_migrationUtility == null)
		{
			// An unqualified name is searched only in the calling assembly and mscorlib.
			Type migUtilityType = Type.GetType("MigrationUtility");
			if (migUtilityType != null)
			{
				_migrationUtility = migUtilityType.Assembly.CreateInstance(migUtilityType.FullName) as IMigrationUtility;
			}
		}

		return _migrationUtility;
	}
}
