/*
 * Configurable provider that places a SecureServerChannelSink in front of the rest of a server
 * channel's sink chain. The properties constructor overrides the defaults "AES" and "ESRI.Manager"
 * with the "algorithm" and "clientName" entries and ignores every other key.
 */
using System.Collections.Generic;
using System.Collections;
using System.Runtime.Remoting.Channels;

namespace ESRI.ArcGIS.RemotingChannel
{
    public class SecureServerChannelSinkProvider : IServerChannelSinkProvider
    {
        IServerChannelSinkProvider _next = null;
        string _algorithm = "AES";
        string _clientName = "ESRI.Manager";

        public SecureServerChannelSinkProvider()
        {
        }
        public SecureServerChannelSinkProvider(IDictionary properties, ICollection providerData)
        {
            foreach (System.Collections.DictionaryEntry dEntry in properties)
            {
                string key = (string)dEntry.Key;
                if (key != null)
                {
                    switch (key)
                    {
                        case "algorithm":
                            _algorithm = (string)dEntry.Value;
                            break;
                        case "clientName":
                            _clientName = (string)dEntry.Value;
                            break;
                        default:
                            {
                                continue;
                            }
                    }
                }
                else
                {
                    continue;
                }
            }
        }

        public IServerChannelSink CreateSink(IChannelReceiver channel)
        {
            IServerChannelSink nextSinkVal = null;
            if (_next != null)
            {
                // The next provider's sink is built first; if it returns null, no secure sink is
                // created. With no next provider at all, the secure sink is created with a null
                // next sink.
                nextSinkVal = _next.CreateSink(channel);
                if (nextSinkVal == null)
                    return null;
            }
            return new SecureServerChannelSink(nextSinkVal, _algorithm, _clientName);
        }

        public void GetChannelData(IChannelDataStore channelData)
        {

        }

        public IServerChannelSinkProvider Next
        {
            get { return _next; }
            set { _next = value; }
        }
    }
}
