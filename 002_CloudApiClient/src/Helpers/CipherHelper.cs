/*
 * Encrypts strings as UTF-8 with AES and decrypts them back. The key and IV are derived afresh on
 * each call from a fixed passphrase and salt, so identical text always yields identical bytes.
 */
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace CloudApiClient.Helpers
{
    /// <summary>
    /// AES encryption of the local licence files (access code, offline licence model, activation files).
    /// A damaged or foreign file fails to decrypt with a CryptographicException.
    /// </summary>
    public static class CipherHelper
    {
        private const string Passphrase = "CloudApiClient.LocalLicenseFiles";
        private static readonly byte[] Salt = Encoding.ASCII.GetBytes("CloudApiClient.Salt");

        public static byte[] Encrypt(string text)
        {
            using (var aes = CreateAes())
            using (var encryptor = aes.CreateEncryptor())
            {
                // Null is encrypted as empty text, so it decrypts to an empty string, not null.
                var data = Encoding.UTF8.GetBytes(text ?? string.Empty);
                return encryptor.TransformFinalBlock(data, 0, data.Length);
            }
        }

        public static string Decrypt(byte[] data)
        {
            // AES output comes in whole 16-byte blocks, so any other length is refused before
            // decrypting.
            if (data == null || data.Length == 0 || data.Length % 16 != 0)
            {
                throw new CryptographicException("Invalid encrypted data.");
            }

            using (var aes = CreateAes())
            using (var decryptor = aes.CreateDecryptor())
            {
                return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 0, data.Length));
            }
        }

        private static Aes CreateAes()
        {
            var aes = Aes.Create();
            // One PBKDF2 stream of 1000 iterations: its first 32 bytes become the key and the next
            // 16 the IV.
            using (var derive = new Rfc2898DeriveBytes(Passphrase, Salt, 1000))
            {
                aes.Key = derive.GetBytes(32);
                aes.IV = derive.GetBytes(16);
            }
            return aes;
        }
    }
}
