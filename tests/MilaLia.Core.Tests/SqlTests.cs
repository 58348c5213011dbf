/*
 * Checks the SQL helper. Typed parameters take their database type from the generic argument and
 * turn null into DBNull. Connection strings registered by the program give the name of their
 * database. The second test stores a connection string in shared static state, so its first
 * asserts hold only if nothing registered one before it in the run.
 */
using System;
using System.Data;
using MilaLia.Core.Shared;
using Xunit;

namespace MilaLia.Core.Tests
{
    public class SqlTests
    {
        private enum Estado { Ativo = 3 }

        [Fact]
        public void TypedParameter_TakesItsTypeFromT()
        {
            var p = SQL.Parameter<int>("idTurma", 7);
            // A bare name gains an '@' prefix.
            Assert.Equal("@idTurma", p.ParameterName);
            Assert.Equal(SqlDbType.Int, p.SqlDbType);
            Assert.Equal(7, p.Value);
            Assert.Equal(SqlDbType.DateTime, SQL.Parameter<DateTime>("d", new DateTime(2024, 3, 5)).SqlDbType);
            Assert.Equal(SqlDbType.NVarChar, SQL.Parameter<string>("@s", "x").SqlDbType);
            Assert.Equal(SqlDbType.Float, SQL.Parameter<double>("n", 1.5).SqlDbType);

            // For a nullable type the database type comes from the underlying type, and a null
            // value becomes DBNull.Value.
            var none = SQL.Parameter<int?>("n", null);
            Assert.Equal(SqlDbType.Int, none.SqlDbType);
            Assert.Equal(DBNull.Value, none.Value);
            Assert.Equal(DBNull.Value, SQL.Parameter<string>("s", null).Value);

            // An enum maps to Int, and its value is stored as the number 3, not the member.
            var e = SQL.Parameter("e", Estado.Ativo);
            Assert.Equal(SqlDbType.Int, e.SqlDbType);
            Assert.Equal(3, e.Value);
        }

        [Fact]
        public void ConnectionStrings_SetByTheProgramWinAndNameTheirDatabase()
        {
            Assert.Equal("", SQL.GetBdName(BdItem.GalmelioSql));                // none configured
            // With no connection string registered, CanConnectTo returns false rather than
            // throwing.
            Assert.False(SQL.CanConnectTo(BdItem.GalmelioSql));

            SQL.SetConnectionString(BdItem.GalmelioSql, "Data Source=localhost;Initial Catalog=Inovar_EB;Integrated Security=True");
            Assert.Equal("Inovar_EB", SQL.GetBdName(BdItem.GalmelioSql));
            // GetBdName also accepts a connection string directly and reads a Database key as well
            // as Initial Catalog. Blank text gives an empty name.
            Assert.Equal("Outra", SQL.GetBdName("Server=x;Database=Outra;User Id=u;Password=p"));
            Assert.Equal("", SQL.GetBdName("  "));
        }
    }
}
