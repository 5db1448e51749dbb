// Stand-in of the GIS server's status (the server object manager that SOMStatusProvider asks over tcp);
// the real server is not served by any package registry. It listens on 127.0.0.1 at the port given as the
// first argument or in GIS_SERVER_PORT (default 8095, the SOMServerPort of 003_ASP/src/web.config) and
// answers each connection with its status lines, then closes it:
//   ServerLevel=workgroup, ServerEdition=basic (the lowest licence; nothing here sets another),
//   ServerLogPath=<its log file>, StartTime=<when it started>.
// Its log file is GISServer.log in its run folder: GIS_SERVER_RUN_DIR, or the folder of the program.
// It also serves the services of its catalogue over HTTP (see Services.cs).
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

public static class Program
{
    private const string Level = "workgroup";
    private const string Edition = "basic";

    public static void Main(string[] args)
    {
        string port = args.Length > 0 ? args[0] : Environment.GetEnvironmentVariable("GIS_SERVER_PORT");
        if (string.IsNullOrEmpty(port))
            port = "8095";
        string runFolder = Environment.GetEnvironmentVariable("GIS_SERVER_RUN_DIR");
        if (string.IsNullOrEmpty(runFolder))
            runFolder = AppDomain.CurrentDomain.BaseDirectory;
        Directory.CreateDirectory(runFolder);
        string logPath = Path.GetFullPath(Path.Combine(runFolder, "GISServer.log"));
        DateTime startTime = DateTime.Now;

        string catalog = Environment.GetEnvironmentVariable("GIS_SERVER_CATALOG");
        if (string.IsNullOrEmpty(catalog))
            catalog = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Catalog.xml");
        string httpPort = Environment.GetEnvironmentVariable("GIS_SERVER_HTTP_PORT");
        new Thread(() => Services.Serve(string.IsNullOrEmpty(httpPort) ? "8096" : httpPort, Path.GetFullPath(catalog), message => Log(logPath, message))) { IsBackground = true }.Start();

        TcpListener listener = new TcpListener(IPAddress.Loopback, int.Parse(port));
        listener.Start();
        Log(logPath, "started on 127.0.0.1:" + port + ", level " + Level + ", edition " + Edition);

        while (true)
        {
            using (TcpClient client = listener.AcceptTcpClient())
            using (StreamWriter writer = new StreamWriter(client.GetStream()))
            {
                writer.WriteLine("ServerLevel=" + Level);
                writer.WriteLine("ServerEdition=" + Edition);
                writer.WriteLine("ServerLogPath=" + logPath);
                writer.WriteLine("StartTime=" + startTime.ToString("o"));
            }
            Log(logPath, "status sent");
        }
    }

    private static readonly object LogLock = new object();

    private static void Log(string logPath, string message)
    {
        lock (LogLock)
            File.AppendAllText(logPath, DateTime.Now.ToString("o") + " " + message + Environment.NewLine);
    }
}
