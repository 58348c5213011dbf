using System.Reflection;
using Xunit;

namespace galnevex.SingleSession.Tests
{
    public class ServiceTests
    {
        [Fact]
        public void TokenFromAnotherOriginIsRefusedBeforeAnyLookup()
        {
            // The table check needs SQL Server; mark it done so the constructor doesn't run it.
            typeof(Service).GetField("_dbInitialized", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, true);
            var token = TokenManager.CreateToken(42, "portal");

            Assert.Null(new Service().TryGetUserId(token, "app"));
        }
    }
}
