/*
 * Checks the AuthHub client. With no AuthHub configured, user validation is refused. A token
 * response is accepted only when it is a JSON object with a non-empty access_token.
 */
using MilaLia.Utilizadores.AuthHub;
using Xunit;

namespace MilaLia.Libraries.Tests
{
    public class UtilizadoresTests
    {
        [Fact]
        public void ValidateUser_RefusesWhenNoAuthHubIsConfigured()
        {
            // Relies on the test run having no AuthHub settings.
            Assert.False(AuthHubClient.IsConfigured());
            Assert.False(AuthHubClient.ValidateUser("aluno@escola.pt", "segredo"));
        }

        [Theory]
        [InlineData("{\"access_token\":\"abc\",\"token_type\":\"Bearer\",\"expires_in\":3600}", true)]
        [InlineData("{\"access_token\":\"\"}", false)]
        [InlineData("{\"error\":\"invalid_grant\"}", false)]
        [InlineData("[1,2]", false)]
        [InlineData("<html>", false)]
        public void TokenConcedido_OnlyWithAnAccessToken(string resposta, bool concedido)
        {
            Assert.Equal(concedido, AuthHubClient.TokenConcedido(resposta));
        }
    }
}
