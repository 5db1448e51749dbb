using System;
using System.Collections;
using System.Configuration;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Threading;

using ESRI.ArcGIS.RemotingChannel;

/// <summary>
/// Hosts the application builder (disk and web server work of the manager) on the secure tcp
/// remoting channel at tcp://127.0.0.1:port/ApplicationBuilder, until it is stopped.
/// </summary>
public static class Program
{
    private const string ObjectUri = "ApplicationBuilder";

    public static void Main(string[] args)
    {
        string port = Environment.GetEnvironmentVariable("APPLICATION_BUILDER_PORT");
        if (string.IsNullOrEmpty(port))
            port = ConfigurationManager.AppSettings["Port"];

        // server sink chain: secure sink (decrypts the request) -> binary formatter
        IDictionary secureProperties = new Hashtable();
        secureProperties["algorithm"] = ConfigurationManager.AppSettings["Algorithm"] ?? "AES";
        secureProperties["clientName"] = ConfigurationManager.AppSettings["ClientName"] ?? "ESRI.Manager";
        SecureServerChannelSinkProvider secureProvider = new SecureServerChannelSinkProvider(secureProperties, null);
        secureProvider.Next = new BinaryServerFormatterSinkProvider();

        IDictionary channelProperties = new Hashtable();
        channelProperties["port"] = port;
        channelProperties["bindTo"] = "127.0.0.1";
        channelProperties["rejectRemoteRequests"] = true;
        ChannelServices.RegisterChannel(new TcpChannel(channelProperties, null, secureProvider), false);

        // the class is internal to App_Code: it is published by name
        Type applicationBuilder = typeof(SecureServerChannelSinkProvider).Assembly.GetType("ESRI.ArcGIS.ADF.ApplicationBuilder.ApplicationBuilder", true);
        RemotingConfiguration.RegisterWellKnownServiceType(applicationBuilder, ObjectUri, WellKnownObjectMode.Singleton);

        Console.WriteLine("Application builder service at tcp://127.0.0.1:{0}/{1}", port, ObjectUri);
        Thread.Sleep(Timeout.Infinite);
    }
}
