/*
 * Server-side counterpart that routes each incoming request by its transaction header. A key
 * request from a client whose name matches the configured one gets a new symmetric key and IV,
 * stored under a fresh GUID and sent back RSA-encrypted to the client's public key, without
 * reaching the next sink. An encrypted request must carry such a GUID. Its key is taken out of the
 * table and used to decrypt the body for the next sink and to encrypt the reply, so each key
 * serves one message.
 */
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.IO;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Channels;

namespace ESRI.ArcGIS.RemotingChannel
{
  internal class SecureServerChannelSink : BaseChannelSinkWithProperties,IServerChannelSink
  {
    private readonly IServerChannelSink _next = null;
    /// <summary>
    /// This field is static, so all instances share the algorithm name most recently passed to any
    /// constructor.
    /// </summary>
    static string _algorithm = "AES";
    private readonly string _clientName;
    // the key of each key exchange, by its transaction id, until the client's message uses it
    private readonly Dictionary<string, SymmetricAlgorithm> _Providers = new Dictionary<string, SymmetricAlgorithm>();

    public SecureServerChannelSink(IServerChannelSink nextSink, string algorithm, string clientName)
    {
      _next = nextSink;
      _algorithm = algorithm;
      _clientName = clientName;
    }

    #region IServerChannelSink Members

    public ServerProcessing ProcessMessage(IServerChannelSinkStack sinkStack, System.Runtime.Remoting.Messaging.IMessage requestMsg, ITransportHeaders requestHeaders, System.IO.Stream requestStream, out System.Runtime.Remoting.Messaging.IMessage responseMsg, out ITransportHeaders responseHeaders, out System.IO.Stream responseStream)
    {
      ServerProcessing serverProc;

      SecureTransaction transType = (SecureTransaction)Convert.ToInt32((string)requestHeaders[CommonHeaders.Transaction]);

      switch (transType)
      {
        case SecureTransaction.SendingPublicKey:
          serverProc = this.MakeSharedKey(requestHeaders, out responseMsg, out responseHeaders, out responseStream);
          break;
        case SecureTransaction.SendingEncryptedMessage:
          serverProc = this.ProcessEncryptedMessage(sinkStack, requestMsg, requestHeaders, requestStream, out responseMsg, out responseHeaders, out responseStream);
          break;
        // Only the server ever sends SendingSharedKey, so an incoming request of that type is
        // rejected like any unknown type.
        case SecureTransaction.SendingSharedKey:
        default:
          throw new ApplicationException("Unknown message type/UnAuthorized Message");

      }
      return serverProc;

    }

    private ServerProcessing ProcessEncryptedMessage(IServerChannelSinkStack sinkStack, System.Runtime.Remoting.Messaging.IMessage requestMsg, ITransportHeaders requestHeaders, System.IO.Stream requestStream, out System.Runtime.Remoting.Messaging.IMessage responseMsg, out ITransportHeaders responseHeaders, out System.IO.Stream responseStream)
    {
      SymmetricAlgorithm _Provider;
      string transactionID = (string)requestHeaders[CommonHeaders.ID];
      // The table is locked because concurrent requests add and take keys; removing the entry here
      // means a second message with the same ID is refused.
      lock (_Providers)
      {
        if (transactionID == null || !_Providers.TryGetValue(transactionID, out _Provider))
          throw new SecureRemotingException("No shared key was made for this message.");
        _Providers.Remove(transactionID);
      }
      Stream encryptedRequestStream = CryptoHelper.GetDecryptedStream(requestStream, _Provider);
      requestStream.Close();

      ServerProcessing serverProc = _next.ProcessMessage(sinkStack, requestMsg, requestHeaders, encryptedRequestStream, out responseMsg, out responseHeaders, out responseStream);

      // Marking the reply tells the client sink that it must decrypt it.
      responseHeaders[CommonHeaders.Transaction] = ((int)SecureTransaction.SendingEncryptedResult).ToString();

      // The plain response stream from the next sink is closed after being wrapped, and the
      // encrypted stream replaces it in the out parameter.
      Stream encryptedResponseStream = CryptoHelper.GetEncryptedStream(responseStream, _Provider);
      responseStream.Close();
      responseStream = encryptedResponseStream;
      return serverProc;
    }

    private ServerProcessing MakeSharedKey(ITransportHeaders requestHeaders, out System.Runtime.Remoting.Messaging.IMessage responseMsg, out ITransportHeaders responseHeaders, out Stream responseStream)
    {
      RSACryptoServiceProvider rsaPovider = new RSACryptoServiceProvider();
            string clientApplication = (string)requestHeaders[CommonHeaders.Message];

            string publicKey = (string)requestHeaders[CommonHeaders.PublicKey];

      if (publicKey == null || publicKey == string.Empty)
        throw new SecureRemotingException("No public key found with which to encrypt the shared key.");

            // The comparison is case-sensitive; a missing or different client name is refused
            // before any key is made.
            if (string.Compare(clientApplication, _clientName, false) != 0)
            {
                throw new SecureRemotingException("Unauthorized !!!"); 
            }

      SymmetricAlgorithm _Provider = CryptoHelper.GetNewSymmetricProvider(_algorithm);
      // A new GUID per exchange ties the later encrypted message to exactly this key.
      string transactionID = Guid.NewGuid().ToString();
      lock (_Providers)
      {
        _Providers[transactionID] = _Provider;
      }

      rsaPovider.FromXmlString(publicKey);
      // Encrypt with true uses OAEP padding, which the client sink's Decrypt expects.
      byte[] enKey = rsaPovider.Encrypt(_Provider.Key, true);
      byte[] enIV = rsaPovider.Encrypt(_Provider.IV, true);
      responseHeaders = new TransportHeaders();
      responseHeaders[CommonHeaders.Transaction] = ((int)SecureTransaction.SendingSharedKey).ToString();
      responseHeaders[CommonHeaders.ID] = transactionID;
      responseHeaders[CommonHeaders.SharedKey] = Convert.ToBase64String(enKey);
      responseHeaders[CommonHeaders.SharedIV] = Convert.ToBase64String(enIV);
            responseMsg = null;
            responseStream = new MemoryStream();
      // Complete with no message and an empty body sends only the headers back to the client.
      return ServerProcessing.Complete;
    }



    public void AsyncProcessResponse(IServerResponseChannelSinkStack sinkStack, object state, System.Runtime.Remoting.Messaging.IMessage msg, ITransportHeaders headers, System.IO.Stream stream)
    {
      throw new Exception("The method or operation is not implemented.");
    }

    public System.IO.Stream GetResponseStream(IServerResponseChannelSinkStack sinkStack, object state, System.Runtime.Remoting.Messaging.IMessage msg, ITransportHeaders headers)
    {
      return null;
    }

    public IServerChannelSink NextChannelSink
    {
      get { return _next; }
    }

    #endregion
  }
}
