using System;
using System.Collections;
using System.Net;
using System.Net.Sockets;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using ESRI.ArcGIS.RemotingChannel;
using Xunit;

namespace CSharp.Tests
{
    public class Echo : MarshalByRefObject
    {
        public string Reverse(string text)
        {
            char[] chars = text.ToCharArray();
            Array.Reverse(chars);
            return new string(chars);
        }
    }

    // a tcp remoting server on 127.0.0.1 behind the secure server sink (configured as a config file would: algorithm)
    public class SecureServer : IDisposable
    {
        public readonly string Url;
        private readonly TcpServerChannel _channel;

        public SecureServer()
        {
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();

            IDictionary properties = new Hashtable { { "name", "secureServer" }, { "port", port }, { "bindTo", "127.0.0.1" } };
            SecureServerChannelSinkProvider provider = new SecureServerChannelSinkProvider(new Hashtable { { "algorithm", "DES" } }, null);
            provider.Next = new BinaryServerFormatterSinkProvider();
            _channel = new TcpServerChannel(properties, provider);
            ChannelServices.RegisterChannel(_channel, false);
            RemotingServices.Marshal(new Echo(), "Echo");
            RemotingServices.Marshal(new Echo(), "EchoForStranger");
            RemotingServices.Marshal(new Echo(), "EchoForPlainClient");
            Url = string.Format("tcp://127.0.0.1:{0}/", port);
        }

        public void Dispose()
        {
            ChannelServices.UnregisterChannel(_channel);
        }
    }

    public class SecureChannelTests : IClassFixture<SecureServer>
    {
        private readonly SecureServer _server;

        public SecureChannelTests(SecureServer server)
        {
            _server = server;
        }

        // the manager reaches the application builder service through the channel RemotingChannelHelper sets up:
        // key exchange, then the call and its result encrypted with the shared key
        [Fact]
        public void ACallCrossesTheSecureChannel()
        {
            RemotingChannelHelper.EnsureChannelIsSecure();
            Echo echo = (Echo)Activator.GetObject(typeof(Echo), _server.Url + "Echo");

            Assert.Equal("lennahc eruces", echo.Reverse("secure channel"));
            Assert.Equal(new string('x', 5000) + "ba", echo.Reverse("ab" + new string('x', 5000)));
        }

        // the server hands its key only to the client named "ESRI.Manager", and takes no unencrypted message
        [Theory]
        [InlineData("EchoForStranger", "Someone.Else")]
        [InlineData("EchoForPlainClient", null)]
        public void TheServerRefusesOtherClients(string uri, string clientName)
        {
            BinaryClientFormatterSinkProvider formatter = new BinaryClientFormatterSinkProvider();
            if (clientName != null)
                formatter.Next = new SecureClientChannelSinkProvider(clientName, "DES");
            // a higher priority than the manager's channel makes this one carry the call
            TcpClientChannel channel = new TcpClientChannel(new Hashtable { { "name", "client" + uri }, { "priority", "100" } }, formatter);
            ChannelServices.RegisterChannel(channel, false);
            try
            {
                Echo echo = (Echo)Activator.GetObject(typeof(Echo), _server.Url + uri);
                Assert.ThrowsAny<RemotingException>(() => echo.Reverse("let me in"));
            }
            finally
            {
                ChannelServices.UnregisterChannel(channel);
            }
        }
    }
}
