using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace MilaLia.Core.Extensions
{
    public static partial class StringExt
    {
        /// <summary>
        /// The text encrypted with the key (AES-256; key and IV derived from the key with
        /// PBKDF2), as Base64. The same text and key always give the same result, so a stored
        /// value can be compared with a newly encrypted one.
        /// </summary>
        public static string Encrypt(this string text, string key)
        {
            if (string.IsNullOrEmpty(key)) throw new ArgumentException("An encryption key is needed.", nameof(key));
            byte[] salt;
            using (var sha = SHA256.Create())
                salt = sha.ComputeHash(Encoding.UTF8.GetBytes(key));
            using (var derive = new Rfc2898DeriveBytes(key, salt, 1000))
            using (var aes = Aes.Create())
            using (var encryptor = aes.CreateEncryptor(derive.GetBytes(32), derive.GetBytes(16)))
            using (var output = new MemoryStream())
            {
                using (var crypto = new CryptoStream(output, encryptor, CryptoStreamMode.Write))
                {
                    var plain = Encoding.Unicode.GetBytes(text ?? "");
                    crypto.Write(plain, 0, plain.Length);
                }
                return Convert.ToBase64String(output.ToArray());
            }
        }
    }
}
