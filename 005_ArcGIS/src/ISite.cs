/// <summary>
/// Summary description for ISite
/// </summary>
public interface ISite
{
	 string Name { get;  set; }
	 string HttpScheme { get;  set; }
	 string Host { get;  set; }
	 int Port { get;  set; }
	 string Path { get;  set; }
}
