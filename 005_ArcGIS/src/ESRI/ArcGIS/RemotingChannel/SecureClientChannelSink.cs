/*
 * Client-side remoting sink that encrypts every synchronous call with a fresh symmetric key. For
 * each call it first sends the next sink an empty request carrying its RSA public key and client
 * name. It reads back the server's key and IV, RSA-encrypted to that public key, along with a
 * transaction ID. It then encrypts the real request body, tags it with that ID, forwards it and
 * decrypts the reply. Each call therefore makes two round trips through the next sink, and the
 * asynchronous members throw.
 */
using System;
using System.Security.Cryptography;
using System.IO;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Channels;

namespace ESRI.ArcGIS.RemotingChannel
{
	internal class SecureClientChannelSink : BaseChannelSinkWithProperties, IClientChannelSink
	{
		private const  string _defaultExceptionText  = "The client sink is unable to maintain a secure channel with server.";

        private string _msg = string.Empty;

        private readonly string _algorithm;
		private readonly IClientChannelSink _next;
		/// <summary>
		/// One RSA key pair per sink, made in the constructor and reused for every key exchange;
		/// the server only ever receives its public half.
		/// </summary>
		private volatile RSACryptoServiceProvider _rsaProvider=null;

		public SecureClientChannelSink(IClientChannelSink nextSink,string algorithm,string msg)
		{
			_algorithm = algorithm;
			_next = nextSink;
            _msg = msg;
			_rsaProvider = new RSACryptoServiceProvider();
		}

		#region IClientChannelSink Members
		public void ProcessMessage(System.Runtime.Remoting.Messaging.IMessage msg,ITransportHeaders requestHeaders ,System.IO.Stream requestStream,out ITransportHeaders responseHeaders ,out System.IO.Stream responseStream)
		{
			try
			{
				try
				{
					// A failure in the second attempt is not caught and reaches the caller.
					SendMessageToServer(msg, requestHeaders ,requestStream,out responseHeaders ,out responseStream);
				}
					// retry when channel was unable to create sink.
				catch
				{
					//recreate key
					SendMessageToServer(msg, requestHeaders ,requestStream,out responseHeaders ,out responseStream);
				}
			}
			finally
			{
				// The caller's request stream is closed whether or not either attempt succeeds.
				requestStream.Close();
			}
		}		
		#endregion

		#region Private Methods
		private void SendMessageToServer(System.Runtime.Remoting.Messaging.IMessage msg,ITransportHeaders requestHeaders ,System.IO.Stream requestStream,out ITransportHeaders responseHeaders,out System.IO.Stream responseStream)
		{
			// The shared key must be obtained before encrypting because the same provider also
			// decrypts the reply.
			SymmetricAlgorithm _provider = ObtainSharedKey(msg, requestHeaders);
			requestStream = SetupEncryptedMessage(requestHeaders, requestStream,_provider );

			_next.ProcessMessage(msg,requestHeaders, requestStream,out responseHeaders, out responseStream);
			responseStream = DecryptResponse(responseStream, responseHeaders, _provider);

		}
		
		private Stream DecryptResponse(Stream responseStream, ITransportHeaders responseHeaders,SymmetricAlgorithm _provider)
		{
			try
			{
				// Only a reply marked SendingEncryptedResult is decrypted, and its raw stream is
				// closed once wrapped; any other type, missing headers or an exception gives null.
				if(responseHeaders!=null)
				{
					string strTransactionType = (string)responseHeaders[CommonHeaders.Transaction];
					int transactionType = Convert.ToInt32(strTransactionType);
					if ((int)SecureTransaction.SendingEncryptedResult == transactionType)
					{
						Stream returnStream = CryptoHelper.GetDecryptedStream(responseStream,_provider);
						responseStream.Close();
						return returnStream ;
					}
				}
			}
			catch { }
			return null ;
		}

		
		private void CreateSharedKeyRequest(ITransportHeaders requestHeaders)
		{
			// ToXmlString(false) exports only the public modulus and exponent.
			string key = _rsaProvider.ToXmlString(false);
			requestHeaders[CommonHeaders.Transaction] = ((int)SecureTransaction.SendingPublicKey).ToString() ;
			requestHeaders[CommonHeaders.PublicKey] = key ;
            // The Message header carries the configured client name, which the server compares
            // with its own before issuing a key.
            requestHeaders[CommonHeaders.Message] = _msg;
		}

		private SymmetricAlgorithm ProcessSharedKeyResponse(ITransportHeaders responseHeaders)
		{
			SecureTransaction tranType = (SecureTransaction)Convert.ToInt32( (string)responseHeaders[CommonHeaders.Transaction]);
			if(tranType != SecureTransaction.SendingSharedKey)
			{
				throw new SecureRemotingException("Server didn't send back a shared key correctly");
			}

			string key = (string)responseHeaders[CommonHeaders.SharedKey];
			string iv  = (string)responseHeaders[CommonHeaders.SharedIV];

			if (key == null || key == String.Empty ) throw new SecureRemotingException("Expected shared key from server.");
			if (iv == null || iv == String.Empty ) throw new SecureRemotingException("Expected shared IV from server.");

			SymmetricAlgorithm _provider = CryptoHelper.GetNewSymmetricProvider(_algorithm);
			// Decrypt with true uses OAEP padding, matching the server's Encrypt call; both values
			// arrive Base64-encoded.
			_provider.Key = _rsaProvider.Decrypt(Convert.FromBase64String(key), true);
			_provider.IV = _rsaProvider.Decrypt(Convert.FromBase64String(iv), true);

			return _provider;
		}	

		private SymmetricAlgorithm ObtainSharedKey(System.Runtime.Remoting.Messaging.IMessage msg, ITransportHeaders requestHeaders)
		{
			// A separate header set and an empty body make up the key request, so the real request
			// headers and stream stay untouched until the key is known.
			TransportHeaders responseHeaders = new TransportHeaders();

			MemoryStream responseStream = new MemoryStream();
			CreateSharedKeyRequest(responseHeaders);
			ITransportHeaders _responseHeaders;
			System.IO.Stream _responseStream;
			_next.ProcessMessage(msg,responseHeaders, responseStream, out _responseHeaders, out _responseStream);
			// the message names the key that the server made for this exchange
			requestHeaders[CommonHeaders.ID] = _responseHeaders[CommonHeaders.ID];

			return ProcessSharedKeyResponse(_responseHeaders);
		}

		private Stream SetupEncryptedMessage(ITransportHeaders requestHeaders,System.IO.Stream requestStream, SymmetricAlgorithm _provider)
		{
			// Setting the type to SendingEncryptedMessage routes the request to the server sink's
			// decrypting path.
			requestStream = CryptoHelper.GetEncryptedStream(requestStream, _provider);
			requestHeaders[CommonHeaders.Transaction] =((int) SecureTransaction.SendingEncryptedMessage).ToString() ;

			return requestStream;
		}
		#endregion

		#region IChannelSinkBase Members

		public void AsyncProcessRequest(IClientChannelSinkStack sinkStack, System.Runtime.Remoting.Messaging.IMessage msg, ITransportHeaders headers, System.IO.Stream stream)
		{
			throw new Exception("The method or operation is not implemented.");
		}

		public void AsyncProcessResponse(IClientResponseChannelSinkStack sinkStack, object state, ITransportHeaders headers, System.IO.Stream stream)
		{
			throw new Exception("The method or operation is not implemented.");
		}

		public System.IO.Stream GetRequestStream(System.Runtime.Remoting.Messaging.IMessage msg, ITransportHeaders headers)
		{
			return null;
		}

		public IClientChannelSink NextChannelSink
		{
			get
			{
				return _next;
			}
		}
		
		#endregion
	}
}
