using System;
using System.Configuration;
using System.IO;
using System.Net.Sockets;

/// <summary>
/// Reports the state of the server object manager (SOM) of the GIS server; SOMStatusProviderFactory
/// creates it by name. The SOM is asked over tcp at the appSettings "SOMServerHost" and "SOMServerPort":
/// a SOM that accepts the connection is connected. It may answer with lines "Name=Value"
/// (ServerLevel, ServerEdition, ServerLogPath, StartTime) before it closes the connection.
/// What the SOM does not say stays at the lowest licence: workgroup level, basic edition.
/// </summary>
public class SOMStatusProvider : ISOMStatusProvider
{
    // time the SOM was first seen connected since it was last seen disconnected
    private DateTime _firstSeenConnected = DateTime.MinValue;

    public ISOMServerStatus GetSOMStatusPollResponse()
    {
        return Query();
    }

    public ServerLevel GetSOMServerLevel()
    {
        return Query().Level;
    }

    public ServerEdition GetSOMServerEdition()
    {
        return Query().Edition;
    }

    public string GetServerLogPath()
    {
        return Query().LogPath;
    }

    public string GetSOMStartUpTime()
    {
        SOMServerStatus status = Query();
        return status.Status == SOMServerStatusEnum.Connected ? status.StartTime.ToString("o") : string.Empty;
    }

    /// <summary>
    /// Asks the SOM; a SOM that does not tell its start time gets the time it was first seen connected.
    /// </summary>
    private SOMServerStatus Query()
    {
        SOMServerStatus status = SOMServerStatus.Query(ConfigurationManager.AppSettings["SOMServerHost"], ConfigurationManager.AppSettings["SOMServerPort"]);
        if (status.Status == SOMServerStatusEnum.Connected)
        {
            if (_firstSeenConnected == DateTime.MinValue)
                _firstSeenConnected = DateTime.Now;
            if (status.StartTime == DateTime.MinValue)
                status.StartTime = _firstSeenConnected;
        }
        else
        {
            _firstSeenConnected = DateTime.MinValue;
        }
        return status;
    }
}

/// <summary>
/// One answer of the SOM.
/// </summary>
internal class SOMServerStatus : ISOMServerStatus
{
    private const int ReadTimeoutMilliseconds = 5000;

    private SOMServerStatusEnum _status = SOMServerStatusEnum.Disconnected;
    private DateTime _startTime = DateTime.MinValue;
    private ServerLevel _level = ServerLevel.workgroup;
    private ServerEdition _edition = ServerEdition.basic;
    private string _logPath = string.Empty;

    public SOMServerStatusEnum Status { get { return _status; } }
    public DateTime StartTime { get { return _startTime; } set { _startTime = value; } }
    public ServerLevel Level { get { return _level; } }
    public ServerEdition Edition { get { return _edition; } }
    public string LogPath { get { return _logPath; } }

    /// <summary>
    /// Connects to the SOM at host:port and reads what it says; a SOM that cannot be reached is disconnected.
    /// </summary>
    public static SOMServerStatus Query(string host, string port)
    {
        SOMServerStatus status = new SOMServerStatus();
        try
        {
            using (TcpClient client = new TcpClient())
            {
                client.Connect(host, int.Parse(port));
                status._status = SOMServerStatusEnum.Connected;
                client.ReceiveTimeout = ReadTimeoutMilliseconds;
                status.ReadAnswer(new StreamReader(client.GetStream()));
            }
        }
        catch (Exception)
        {
            // unreachable, or the SOM stopped talking: keep what is known so far
        }
        return status;
    }

    private void ReadAnswer(StreamReader reader)
    {
        string line;
        while ((line = reader.ReadLine()) != null)
        {
            int equals = line.IndexOf('=');
            if (equals < 0)
                continue;
            string name = line.Substring(0, equals).Trim();
            string value = line.Substring(equals + 1).Trim();
            switch (name)
            {
                case "ServerLevel":
                    Enum.TryParse(value, true, out _level);
                    break;
                case "ServerEdition":
                    Enum.TryParse(value, true, out _edition);
                    break;
                case "ServerLogPath":
                    _logPath = value;
                    break;
                case "StartTime":
                    DateTime.TryParse(value, out _startTime);
                    break;
            }
        }
    }
}
