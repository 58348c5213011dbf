/*
 * Creates tokens with a user, an origin and an optional lifetime, then validates them. Validation
 * returns null for expired or altered tokens unless the expiry check is switched off.
 */
using System;
using System.Linq;
using Xunit;

namespace galnevex.SingleSession.Tests
{
    public class TokenManagerTests
    {
        [Fact]
        public void CreatedTokenValidatesToItsUserAndOrigin()
        {
            var token = TokenManager.CreateToken(42, "portal");

            var result = TokenManager.ValidateToken(token);

            Assert.Equal(42, result.IdUser);
            Assert.Equal("portal", result.Origin);
            // With no lifetime argument, the token spans 30 units between issue and expiry.
            Assert.Equal(30, result.Exp - result.Iat);
        }

        [Fact]
        public void ExpiredTokenIsRefused()
        {
            // A lifetime of -5 puts Exp before Iat, so the token has already expired when it is
            // validated.
            var token = TokenManager.CreateToken(42, "portal", -5);

            Assert.Null(TokenManager.ValidateToken(token));
        }

        [Fact]
        public void IgnoreExpiracyDateAcceptsExpiredToken()
        {
            var token = TokenManager.CreateToken(42, "portal", -5);

            var result = TokenManager.ValidateToken(token, ignoreExpiracyDate: true);

            Assert.Equal(42, result.IdUser);
        }

        [Fact]
        public void TamperedTokenIsNotAccepted()
        {
            var parts = TokenManager.CreateToken(42, "portal").Split('.');
            // Flip one character of the ciphertext (the fourth of the five JWE segments).
            var c = parts[3].ToCharArray();
            // Swapping between A and B makes sure the character really changes, whatever it was.
            c[0] = c[0] == 'A' ? 'B' : 'A';
            parts[3] = new string(c);

            Assert.Null(TokenManager.ValidateToken(string.Join(".", parts)));
        }
    }
}
