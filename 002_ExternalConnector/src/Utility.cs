/*
 * Encrypts strings with DES into Base64 text and decrypts them back, with both methods using the
 * shared static bytes as key and initialization vector. A value therefore decrypts only with the
 * same bytes. Empty input or any failure is logged and gives an empty string instead of an
 * exception. A helper also rewrites a built statement only outside its single-quoted parts.
 */
using System;
using System.Text;
using System.Security.Cryptography;
using System.IO;
using sp2010 = Pelvera.Common.Logger;

namespace ExternalConnector
{
    /// <summary>
    /// The Utility Class
    /// </summary>
    public class Utility
    {
        public static string Encrypt(string originalString)
        {
            string cryptedString = string.Empty;
            try
            {
                if (string.IsNullOrEmpty(originalString))
                {
                    // The catch below handles this, so empty input returns string.Empty after a
                    // log entry.
                    throw new ArgumentNullException("The string which needs to be encrypted can not be null.");
                }
                DESCryptoServiceProvider cryptoProvider = new DESCryptoServiceProvider();
                MemoryStream memoryStream = new MemoryStream();
                CryptoStream cryptoStream = new CryptoStream(memoryStream, cryptoProvider.CreateEncryptor(bytes, bytes), CryptoStreamMode.Write);
                StreamWriter writer = new StreamWriter(cryptoStream);
                writer.Write(originalString);
                writer.Flush();
                // The writer is flushed first so its buffered text reaches the crypto stream.
                // FlushFinalBlock then pads and writes the last block, which would otherwise be
                // missing from the output.
                cryptoStream.FlushFinalBlock();
                writer.Flush();
                // GetBuffer can return more bytes than were written, so only the first Length
                // bytes are encoded.
                cryptedString = Convert.ToBase64String(memoryStream.GetBuffer(), 0, (Int32)memoryStream.Length);

            }
            catch (Exception exe)
            {
                sp2010.LogManager logger = sp2010.LogManager.GetInstance();
                logger.WriteToLog("Utility", "Encrypt()", exe.Message);
            }
            return cryptedString;
        }

        public static string Decrypt(string cryptedString)
        {
            string originalString = string.Empty;
            try
            {
                if (string.IsNullOrEmpty(cryptedString))
                {
                    throw new ArgumentNullException("The string which needs to be decrypted can not be null.");
                }
                DESCryptoServiceProvider cryptoProvider = new DESCryptoServiceProvider();
                MemoryStream memoryStream = new MemoryStream(Convert.FromBase64String(cryptedString));
                // Input that is not valid Base64, or whose padding does not match these bytes,
                // throws here or while reading, and the catch turns that into an empty result.
                CryptoStream cryptoStream = new CryptoStream(memoryStream, cryptoProvider.CreateDecryptor(bytes, bytes), CryptoStreamMode.Read);
                StreamReader reader = new StreamReader(cryptoStream);
                originalString = reader.ReadToEnd();
            }
            catch (Exception exe)
            {
                sp2010.LogManager logger = sp2010.LogManager.GetInstance();
                logger.WriteToLog("Utility", "Decrypt()", exe.Message);
            }
            return originalString;
        }

        /// <summary>
        /// Replaces oldValue with newValue in a built statement outside its quoted values, so the
        /// bracket fix-ups of table and column names leave the data as it is.
        /// </summary>
        public static string ReplaceOutsideLiterals(string query, string oldValue, string newValue)
        {
            string[] parts = query.Split('\'');
            // Splitting on quotes puts the text outside literals at even indexes. For a 'b' c, the
            // parts are "a ", "b" and " c", and only indexes 0 and 2 change. A doubled quote, as
            // in 'it''s', yields an empty even part between the two quotes, so the literal stays
            // untouched.
            for (int i = 0; i < parts.Length; i += 2)
            {
                parts[i] = parts[i].Replace(oldValue, newValue);
            }
            return string.Join("'", parts);
        }

        /// <summary>
        /// These are eight ASCII bytes, the size DES expects for both its key and its IV.
        /// </summary>
        private static byte[] bytes = Encoding.ASCII.GetBytes("Organize");

        public static class CLog
        {
            /// <summary>
            /// Passes straight through to the shared logger instance.
            /// </summary>
            public static sp2010.LogManager GetInstance() { return sp2010.LogManager.GetInstance(); }
        }
    }
}
