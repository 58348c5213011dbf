/*
 * Issues and reads short-lived user tokens as encrypted JWE strings through the jose-jwt library,
 * keyed by a fixed passphrase. CreateToken stamps issue and expiry times in Unix seconds via
 * GetExpTime and encrypts a SingleSessionToken payload; ValidateToken decrypts it and rejects it
 * once the expiry has passed.
 */
using System;
using Jose;

namespace galnevex.SingleSession
{
    public class TokenManager
    {
        private const String KEY = "REPLACE_WITH_32_CHARACTER_SECRET";

        public static string CreateToken(int idUser, string source)
        {
            // Default lifetime is 30 seconds.
            return CreateToken(idUser, source, 30);
        }

        public static string CreateToken(int idUser, string source, int expirationSeconds)
        {
            var jsonWebTokenTimes = GetExpTime(expirationSeconds);

            var customToken = new SingleSessionToken
            {
                IdUser = idUser,
                Origin = source,
                Exp = jsonWebTokenTimes.Exp,
                Iat = jsonWebTokenTimes.Iat
                
            };

            // PBES2_HS256_A128KW derives the key-wrapping key from the passphrase and
            // A128CBC_HS256 encrypts and authenticates the payload, so the claims are encrypted
            // rather than just signed.
            String token = JWT.Encode(customToken, KEY, JweAlgorithm.PBES2_HS256_A128KW, JweEncryption.A128CBC_HS256);
            return token;
        }
        
        public static SingleSessionToken ValidateToken(String token, bool ignoreExpiracyDate = false)
        {
            SingleSessionToken tok;
            try
            {
                // Any decoding failure, such as a malformed string or a different key, becomes
                // null instead of an exception.
                tok = JWT.Decode<SingleSessionToken>(token, KEY);
            }
            catch (Exception)
            {
                return null;
            }
            
            if (tok == null)
                return null;

            if (ignoreExpiracyDate) 
                return tok;
                
            var startTime = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);
                
            var resultTimes = startTime.AddSeconds(tok.Exp);
                
            // With Exp 1030, a check at 1030.5 Unix seconds rejects the token, while one at
            // exactly 1030 still accepts it; Iat is not checked.
            if (resultTimes < DateTime.UtcNow)
                return null;
            
            return tok;
        }
        
        public static String RenewToken(String token)
        {
            return "";
        }
        

        public class JsonWebTokenTimes
        {
            public long Exp { get; set; }
            public long Iat { get; set; }
        }

        private static JsonWebTokenTimes GetExpTime(int expirationSeconds)
        {
            var startTime = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);
            // Rounds to the nearest whole second, so Iat can be up to half a second after the real
            // time; Exp is Iat plus the lifetime, for example 1000 + 30 = 1030.
            var createdOn = (long)Math.Round((DateTime.UtcNow - startTime).TotalSeconds);
            var secondsUntilExpire = expirationSeconds;
            var exp = createdOn + secondsUntilExpire;
            return new JsonWebTokenTimes{Iat = createdOn, Exp = exp};
        }
        
        private static JsonWebTokenTimes GetExpTime()
        {
            return GetExpTime(60);
        }

    }
    
}
