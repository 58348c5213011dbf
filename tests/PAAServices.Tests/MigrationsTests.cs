using System;
using System.Linq;
using System.Reflection;
using Xunit;

namespace PAAServices.Tests
{
    public class MigrationsTests
    {
        [Fact]
        public void EveryUpdateHasItsOwnVersionNumberAndNoneIsSkipped()
        {
            // RunMigrations runs the updates above the last recorded version in the order of these
            // numbers and records each one, so each number must be used once.
            var assembly = typeof(Migrations).Assembly;
            var baseType = assembly.GetType("PAAServices.UpdateBase");
            var versionNumber = baseType.GetProperty("VersionNumber", BindingFlags.Instance | BindingFlags.NonPublic);

            var versions = assembly.GetTypes()
                .Where(t => t != baseType && baseType.IsAssignableFrom(t))
                .Select(t => (int)versionNumber.GetValue(Activator.CreateInstance(t, true)))
                .OrderBy(v => v)
                .ToList();

            Assert.Equal(Enumerable.Range(1, versions.Count), versions);
        }
    }
}
