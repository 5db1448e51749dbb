/*
 * Registers a client TCP remoting channel whose binary formatter hands messages to a
 * SecureClientChannelSinkProvider, unless a channel named tcp is already registered, so repeated
 * calls register it only once.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Remoting.Channels;
using System.Collections;
using System.Configuration;
using System.Runtime.Remoting.Channels.Tcp;

using ESRI.ArcGIS.RemotingChannel;


    public abstract class RemotingChannelHelper
    {
        public static void EnsureChannelIsSecure()
        {
            if (!HasAnAlreadyRegisteredTcpChannel())
            {
                // The binary formatter is first in the client sink chain, with the secure provider
                // as its next link; the provider gets a client name, defaulting to ESRI.Manager
                // when the setting is absent, and AES.
                BinaryClientFormatterSinkProvider clientFormatterSinkProvider = new BinaryClientFormatterSinkProvider();

                // the name that the service takes from its clients (its setting ClientName)
                clientFormatterSinkProvider.Next = new SecureClientChannelSinkProvider(ConfigurationManager.AppSettings["ApplicationBuilderClientName"] ?? "ESRI.Manager", "AES");

                IDictionary clientProperties = new Hashtable();

                // With an empty property table the channel keeps its default name, tcp, which is
                // the name the check below looks for.
                TcpChannel channel = new TcpChannel(clientProperties, clientFormatterSinkProvider, null);

                ChannelServices.RegisterChannel(channel, false);
            }
        }

        private static bool HasAnAlreadyRegisteredTcpChannel()
        {
            foreach (IChannel channel in ChannelServices.RegisteredChannels)
            {
                // Case-sensitive name match; registering a second channel with the same name would
                // throw, which this check prevents.
                if (String.Compare(channel.ChannelName, "tcp") == 0)
                    return true;
            }

            return false;
        }
    }
