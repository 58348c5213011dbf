/*
 * Checks the lookups of school levels and user profiles by ID.
 */
using System.Linq;
using PAAServices.Anos;
using PAAServices.Utilizadores;
using Xunit;

namespace PAAServices.Tests
{
    public class AnosPerfisTests
    {
        [Fact]
        public void LevelsBetweenGoByIdBothBoundsIncluded()
        {
            var levels = Level.GetLevelsBetween(Level.Y10, Level.CEF_3);

            // Both bounds are included and there is no level 17, so the IDs run from 14 to 23 with
            // that gap. Swapped bounds give an empty list.
            Assert.Equal(new[] { 14, 15, 16, 18, 19, 20, 21, 22, 23 }, levels.Select(x => x.ID));
            Assert.Empty(Level.GetLevelsBetween(Level.CEF_3, Level.Y10));
        }

        [Fact]
        public void LevelsBelowTheFirstYearArePreSchoolButNotCreche()
        {
            Assert.Equal(new[] { Level.P3, Level.P4, Level.P5, Level.P6 }, Level.GetLevelsBelow(Level.Y1));
            // EFA is found by its ID 104, while an unused ID gives null.
            Assert.Same(Level.EFA, Level.GetLevelByID(104));
            Assert.Null(Level.GetLevelByID(17));
        }

        [Fact]
        public void ProfilesAreFoundByIdAndListedWithCoordenadorBeforeGestor()
        {
            Assert.Equal("Validador", Perfil.Get(3).Designacao);
            Assert.Null(Perfil.Get(7));
            // GetAll puts profile 6 between 3 and 4 rather than sorting by ID.
            Assert.Equal(new[] { 1, 2, 3, 6, 4, 5 }, Perfil.GetAll().Select(x => x.ID));
        }
    }
}
