using System.Runtime.Remoting.Channels;

namespace ESRI.ArcGIS.RemotingChannel
{
    /// <summary>
    /// Client side provider of the secure channel: puts a SecureClientChannelSink
    /// between the formatter and the transport.
    /// </summary>
    public class SecureClientChannelSinkProvider : IClientChannelSinkProvider
    {
        IClientChannelSinkProvider _next = null;
        string _msg = string.Empty;
        string _algorithm = "AES";

        /// <param name="msg">Name of the client application the server checks.</param>
        /// <param name="algorithm">Name of the symmetric algorithm shared with the server.</param>
        public SecureClientChannelSinkProvider(string msg, string algorithm)
        {
            _msg = msg;
            _algorithm = algorithm;
        }

        public IClientChannelSink CreateSink(IChannelSender channel, string url, object remoteChannelData)
        {
            IClientChannelSink nextSinkVal = null;
            if (_next != null)
            {
                nextSinkVal = _next.CreateSink(channel, url, remoteChannelData);
                if (nextSinkVal == null)
                    return null;
            }
            return new SecureClientChannelSink(nextSinkVal, _algorithm, _msg);
        }

        public IClientChannelSinkProvider Next
        {
            get { return _next; }
            set { _next = value; }
        }
    }
}
