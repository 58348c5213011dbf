using System;
using System.Security.Cryptography;

namespace MembershipRolesProfiles.PasswordSecurity
{
    /// <summary>
    /// Salted password hashes (PBKDF2, HMAC-SHA1), stored as "sha1:iterations:hashBytes:salt:hash"
    /// with the salt and hash in base 64.
    /// </summary>
    public static class PasswordStorage
    {
        private const int SaltBytes = 24;
        private const int HashBytes = 18;
        private const int Iterations = 64000;

        public static string CreateHash(string password)
        {
            var salt = new byte[SaltBytes];
            using (var rng = new RNGCryptoServiceProvider()) rng.GetBytes(salt);
            var hash = Pbkdf2(password, salt, Iterations, HashBytes);
            return "sha1:" + Iterations + ":" + hash.Length + ":" + Convert.ToBase64String(salt) + ":" + Convert.ToBase64String(hash);
        }

        /// <summary>True when password gives goodHash; a goodHash not in the format above throws FormatException.</summary>
        public static bool VerifyPassword(string password, string goodHash)
        {
            var parts = goodHash.Split(':');
            if (parts.Length != 5 || parts[0] != "sha1")
                throw new FormatException("Hash de password inválido.");
            var iterations = int.Parse(parts[1]);
            var salt = Convert.FromBase64String(parts[3]);
            var expected = Convert.FromBase64String(parts[4]);
            if (expected.Length != int.Parse(parts[2]))
                throw new FormatException("Hash de password inválido.");
            var actual = Pbkdf2(password, salt, iterations, expected.Length);
            // Compares every byte, so the time taken does not tell how much matched.
            var diff = 0;
            for (var i = 0; i < expected.Length; i++) diff |= expected[i] ^ actual[i];
            return diff == 0;
        }

        private static byte[] Pbkdf2(string password, byte[] salt, int iterations, int bytes)
        {
            using (var pbkdf2 = new Rfc2898DeriveBytes(password, salt, iterations))
                return pbkdf2.GetBytes(bytes);
        }
    }
}
