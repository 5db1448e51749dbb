using System.IO;
using System.Security.Cryptography;

namespace ESRI.ArcGIS.RemotingChannel
{
    /// <summary>
    /// Encrypts and decrypts the message streams of the secure channel.
    /// </summary>
    internal class CryptoHelper
    {
        /// <summary>
        /// Creates a provider of the named symmetric algorithm (e.g. "AES") with a new key and IV.
        /// </summary>
        public static SymmetricAlgorithm GetNewSymmetricProvider(string algorithm)
        {
            SymmetricAlgorithm provider = SymmetricAlgorithm.Create(algorithm);
            provider.GenerateKey();
            provider.GenerateIV();
            return provider;
        }

        /// <summary>
        /// Reads the stream to its end and returns its encrypted content, positioned at the start.
        /// </summary>
        public static Stream GetEncryptedStream(Stream inStream, SymmetricAlgorithm provider)
        {
            return Transform(inStream, provider.CreateEncryptor());
        }

        /// <summary>
        /// Reads the stream to its end and returns its decrypted content, positioned at the start.
        /// </summary>
        public static Stream GetDecryptedStream(Stream inStream, SymmetricAlgorithm provider)
        {
            return Transform(inStream, provider.CreateDecryptor());
        }

        private static Stream Transform(Stream inStream, ICryptoTransform transform)
        {
            MemoryStream outStream = new MemoryStream();
            using (transform)
            {
                // the crypto stream is not closed: that would close outStream too
                CryptoStream cryptoStream = new CryptoStream(outStream, transform, CryptoStreamMode.Write);
                inStream.CopyTo(cryptoStream);
                cryptoStream.FlushFinalBlock();
            }
            outStream.Position = 0;
            return outStream;
        }
    }
}
