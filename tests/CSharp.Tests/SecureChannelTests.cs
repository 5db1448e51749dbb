using System;
using System.Collections;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Remoting.Messaging;
using System.Security.Cryptography;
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
            SecureServerChannelSinkProvider provider = new SecureServerChannelSinkProvider(new Hashtable { { "algorithm", "AES" } }, null);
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
                formatter.Next = new SecureClientChannelSinkProvider(clientName, "AES");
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

        // the key exchange as the server sink answers it: the shared key encrypted (OAEP) to the client's public key
        private static byte[] ExchangeKey(IServerChannelSink sink, string clientName)
        {
            RSACryptoServiceProvider rsa = new RSACryptoServiceProvider();
            TransportHeaders request = new TransportHeaders();
            request["sc_TransactionType"] = "1";
            request["sc_PublicKey"] = rsa.ToXmlString(false);
            request["sc_Message"] = clientName;
            IMessage responseMessage;
            ITransportHeaders response;
            Stream responseStream;
            sink.ProcessMessage(null, null, request, null, out responseMessage, out response, out responseStream);
            return rsa.Decrypt(Convert.FromBase64String((string)response["sc_SharedKey"]), true);
        }

        // with no settings each exchange gets an AES key of its own, so no client reads another's messages; a client
        // name set in the settings takes the place of "ESRI.Manager"
        [Fact]
        public void EachKeyExchangeGetsAKeyOfItsOwnForTheSetClientName()
        {
            IServerChannelSink sink = new SecureServerChannelSinkProvider(new Hashtable(), null).CreateSink(null);
            byte[] first = ExchangeKey(sink, "ESRI.Manager");

            Assert.Equal(32, first.Length);
            Assert.NotEqual(first, ExchangeKey(sink, "ESRI.Manager"));
            IServerChannelSink named = new SecureServerChannelSinkProvider(new Hashtable { { "clientName", "Site.Of.Ours" } }, null).CreateSink(null);
            Assert.Equal(32, ExchangeKey(named, "Site.Of.Ours").Length);
            Assert.Throws<SecureRemotingException>(() => ExchangeKey(named, "ESRI.Manager"));
        }
    }
}
