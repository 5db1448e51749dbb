/*
 * Holds SQL Server connection details (name, server, catalog, credentials, trusted flag) and turns
 * them into a ConnectionStringSettings, or the reverse. Values come from a JSON string, from a
 * dictionary with the same keys that ToJSON writes, or from an assigned ConnectionStringSettings
 * that SqlConnectionStringBuilder parses. BuildConnectionString composes the string from the
 * current property values and caches it in _connectionString. ConnectionString reads that cache
 * and builds it on first use.
 */
using System;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Web.Script.Serialization;
using System.Configuration;
using Resources;

[Serializable]
public class ConnectionStringInfo
{
    /// <summary>
    /// Cached settings. Null until built or assigned, and not rebuilt when properties change
    /// afterwards.
    /// </summary>
    private ConnectionStringSettings _connectionString;
    /// <summary>
    /// Becomes the name of the ConnectionStringSettings that BuildConnectionString creates.
    /// </summary>
    private string _name = "ags";
    private string _server = "localhost";
    private string _userName = "";
    private string _password = "";
    private string _catalog = "master";
    private bool _useTrusted = true;

    public ConnectionStringInfo()
    {
    }

    public ConnectionStringInfo(string json)
    {
        JavaScriptSerializer serializer = new JavaScriptSerializer();
        // A JSON array or scalar does not give a dictionary, so values is null and
        // GetFromDictionary throws on its first lookup.
        Dictionary<string, object> values = serializer.DeserializeObject(json) as Dictionary<string, object>;
        GetFromDictionary(values);
    }

    public ConnectionStringInfo(Dictionary<string, object> dict)
    {
        GetFromDictionary(dict);
    }

    /// <summary>
    /// Every key must be present, or the indexer throws KeyNotFoundException. UseTrusted must hold
    /// a boolean, because the unboxing cast throws on null or on any other type.
    /// </summary>
    private void GetFromDictionary(Dictionary<string, object> dict)
    {
        this.Name = dict["Name"] as string;
        this.Server = dict["Server"] as string;
        this.Username = dict["Username"] as string;
        this.Password = dict["Password"] as string;
        this.Catalog = dict["Catalog"] as string;
        this.UseTrusted = (bool)dict["UseTrusted"];
        // Rebuilds the cache so that ConnectionString matches the values just read.
        BuildConnectionString();
    }

    public string ToJSON()
    {
        JavaScriptSerializer serializer = new JavaScriptSerializer();
        // Serializes the readable public properties, so the output includes Password, IsLocal and
        // ConnectionString but not the write-only ConnectionStringSettings.
        string json = serializer.Serialize(this);
        return json;
    }


    public string Name
    {
        get
        {
            return this._name;
        }
        set
        {
            this._name = value;
        }
    }

    public string Server
    {
        get
        {
            return this._server;
        }
        set
        {
            this._server = value;
        }
    }

    public string Username
    {
        get
        {
            return this._userName;
        }
        set
        {
            this._userName = value;
        }
    }

    public string Password
    {
        get
        {
            return this._password;
        }
        set
        {
            this._password = value;
        }
    }

    public string Catalog
    {
        get
        {
            return this._catalog;
        }
        set
        {
            this._catalog = value;
        }
    }

    public bool UseTrusted
    {
        get
        {
            return this._useTrusted;
        }
        set
        {
            this._useTrusted = value;
        }
    }

    public bool IsLocal
    {
        get
        {
            return this.Server == Environment.MachineName || this.Server.Contains(@".\") || this.Server.Contains(ManagerResources.LocalHost) || this.Server.Contains(@"127.0.0.1");
        }
    }

    /// <summary>
    /// Write-only. Assigning adopts the given settings and copies their parts into the properties.
    /// </summary>
    public ConnectionStringSettings ConnectionStringSettings
    {
        set
        {
            SetConnectionString(value);
        }
    }

    public string ConnectionString
    {
        get
        {
            if (this._connectionString == null)
                BuildConnectionString();
            return this._connectionString.ConnectionString;

        }
    }

    private void SetConnectionString(ConnectionStringSettings connStringSettings)
    {
        this._connectionString = connStringSettings;
        string connString = this._connectionString.ConnectionString;

        // An empty connection string keeps the current property values and replaces the assigned
        // settings with a newly built one.
        if (string.IsNullOrEmpty(connString))
        {
            BuildConnectionString();
            return;
        }

        // Parses the string so the properties mirror it. For example, "Data Source=db1;Initial
        // Catalog=gis;Integrated Security=true" gives Server "db1", Catalog "gis" and UseTrusted
        // true.
        SqlConnectionStringBuilder sqlBuilder = new SqlConnectionStringBuilder(connString);
        this.Server = sqlBuilder.DataSource;
        this.Catalog = sqlBuilder.InitialCatalog;
        this.UseTrusted = sqlBuilder.IntegratedSecurity;
        this.Username = sqlBuilder.UserID;
        this.Password = sqlBuilder.Password;
    }

    private void BuildConnectionString()
    {
        string strconn = "";
        // Trusted mode leaves out credentials, and the bool formats as "True". Server "db1" with
        // Catalog "master" gives "Server=db1;Initial Catalog=master; Integrated Security=True;".
        if (this.UseTrusted)
            strconn = string.Format("Server={0};Initial Catalog={1}; Integrated Security={2};", this.Server, this.Catalog, this.UseTrusted);
        else
            strconn = string.Format("Server={0};Initial Catalog={1};user id={2};Password={3};", this.Server, this.Catalog, this.Username, this.Password);

        this._connectionString = new ConnectionStringSettings(this._name, strconn);
    }
}
