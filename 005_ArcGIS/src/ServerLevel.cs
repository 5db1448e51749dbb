/// <summary>
/// Two levels: workgroup is zero, the default, and enterprise is one.
/// </summary>
public enum ServerLevel
{
    workgroup,
    enterprise,
}
