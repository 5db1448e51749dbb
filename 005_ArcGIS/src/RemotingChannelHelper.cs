using System;
using System.Collections.Generic;
using System.Runtime.Remoting.Channels;
using System.Collections;
using System.Runtime.Remoting.Channels.Tcp;

using ESRI.ArcGIS.RemotingChannel;


    public abstract class RemotingChannelHelper
    {
        public static void EnsureChannelIsSecure()
        {
            if (!HasAnAlreadyRegisteredTcpChannel())
            {
                BinaryClientFormatterSinkProvider clientFormatterSinkProvider = new BinaryClientFormatterSinkProvider();

                clientFormatterSinkProvider.Next = new SecureClientChannelSinkProvider("ESRI.Manager", "DES");

                IDictionary clientProperties = new Hashtable();

                TcpChannel channel = new TcpChannel(clientProperties, clientFormatterSinkProvider, null);

                ChannelServices.RegisterChannel(channel, false);
            }
        }

        private static bool HasAnAlreadyRegisteredTcpChannel()
        {
            foreach (IChannel channel in ChannelServices.RegisteredChannels)
            {
                if (String.Compare(channel.ChannelName, "tcp") == 0)
                    return true;
            }

            return false;
        }
    }
