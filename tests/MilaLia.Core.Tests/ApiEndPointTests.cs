/*
 * Tests ApiEndPoint's URL checks: which entries ValidateUrls reports as invalid and how
 * NormalizeURL trims and ends a URL.
 */
using System.Collections.Generic;
using Xunit;

namespace MilaLia.Core.Tests
{
    public class ApiEndPointTests
    {
        [Fact]
        public void ValidateUrls_ReturnsOnlyTheInvalidOnes()
        {
            var urls = new List<string> { "http://escola.pt/app", "https://x.pt:8443/api/", "", null, "  ", "escola.pt/app", "ftp://escola.pt", "http//x", "/app" };
            // Empty, null and blank entries are not reported; only http or https absolute URLs
            // pass, so a missing scheme, another scheme, a missing colon or a relative path is
            // returned.
            Assert.Equal(new[] { "escola.pt/app", "ftp://escola.pt", "http//x", "/app" }, ApiEndPoint.ValidateUrls(urls));
            Assert.Empty(ApiEndPoint.ValidateUrls(new List<string> { "http://localhost/" }));
        }

        [Theory]
        [InlineData("  http://escola.pt/app//  ", "http://escola.pt/app/")]
        [InlineData("   ", "")]
        public void NormalizeURL_TrimsAndEndsWithOneSlash(string given, string expected)
        {
            // Surrounding spaces are trimmed and trailing slashes collapse to one; a blank input
            // gives an empty string, not "/".
            Assert.Equal(expected, ApiEndPoint.NormalizeURL(given));
        }
    }
}
