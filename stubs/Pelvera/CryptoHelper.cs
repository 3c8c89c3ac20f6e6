/*
 * Stands in for the maker's string encryption helper (Pelvera.Windows.Management.CryptoHelper):
 * AES with a key and IV derived (PBKDF2, the given iterations) from the password and pass phrase
 * over the salt; the cipher text travels as Base64.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace Pelvera.Windows.Management
{
    public static class CryptoHelper
    {
        public static string Encrypt(string plainText, string password, string salt, int iterations, string passPhrase, int keySize)
        {
            using (SymmetricAlgorithm aes = CreateAes(password, salt, iterations, passPhrase, keySize))
            using (ICryptoTransform encryptor = aes.CreateEncryptor())
            {
                byte[] plain = Encoding.UTF8.GetBytes(plainText);
                return Convert.ToBase64String(encryptor.TransformFinalBlock(plain, 0, plain.Length));
            }
        }

        public static string Decrypt(string cipherText, string password, string salt, int iterations, string passPhrase, int keySize)
        {
            using (SymmetricAlgorithm aes = CreateAes(password, salt, iterations, passPhrase, keySize))
            using (ICryptoTransform decryptor = aes.CreateDecryptor())
            {
                byte[] cipher = Convert.FromBase64String(cipherText);
                return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(cipher, 0, cipher.Length));
            }
        }

        private static SymmetricAlgorithm CreateAes(string password, string salt, int iterations, string passPhrase, int keySize)
        {
            Rfc2898DeriveBytes derive = new Rfc2898DeriveBytes(password + passPhrase, Encoding.UTF8.GetBytes(salt), iterations);
            Aes aes = Aes.Create();
            aes.KeySize = keySize;
            aes.Key = derive.GetBytes(keySize / 8);
            aes.IV = derive.GetBytes(aes.BlockSize / 8);
            return aes;
        }
    }
}
