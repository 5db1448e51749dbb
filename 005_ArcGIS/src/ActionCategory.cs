/// <summary>
/// Summary description for ActionCategory
/// </summary>
public enum ActionCategory
{
	DEFAULT,
	USER_CONTROL_TASKS_SYNC,
	CodeFiles = USER_CONTROL_TASKS_SYNC,
}
