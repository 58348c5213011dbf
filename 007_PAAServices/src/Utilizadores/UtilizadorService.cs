/*
 * Reads user data from the membership provider and from direct SQL queries, pairing membership
 * users with the display names held in UserNameCache. A name row is added only when none exists
 * for the user, and the sign-in flag comes from a JSON model stored in a key-value table.
 */
using MilaLia.Core;
using MilaLia.Core.Data;
using MilaLia.Core.Shared;
using MembershipRolesProfiles.Roles;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using MilaLia.Core.Extensions;
using MilaLia.Core.Extensions.Data;
using ServiceStack;
using ServiceStack.Text;

namespace PAAServices.Utilizadores
{
    public class UtilizadorService
    {
        /// <summary>
        /// Obtem todos os utilizadores da BD
        /// </summary>
        public static List<Utilizador> Get()
        {
            var all = new List<Utilizador>();

            var users = MembershipRolesProfiles.Roles.GalmelioMembership.GetAllUsers();
            foreach (System.Web.Security.MembershipUser utilizador in users)
            {
                // An unknown ID gives an empty name, which NomeAMostrar then replaces with the
                // login.
                var nome = UserNameCache.GetUserFullName(utilizador.ProviderUserKey);
                // ProviderUserKey must be a boxed int or this cast throws.
                all.Add(new PAAServices.Utilizadores.Utilizador { ID = (int)utilizador.ProviderUserKey, Nome = nome, Login = utilizador.UserName });
            }

            return all;
        }

        public static List<int> GetListaIDUtilizadoresSemPerfis()
        {
            // The left join keeps users with no UtilizadorNoPerfil row, which are the rows where
            // the joined key is null.
            var dt = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.Mysql, @"select PK_Utilizador 
from Utilizador 
left join UtilizadorNoPerfil on PK_Utilizador = FK_Utilizador 
where PK_UtilizadorNoPerfil is null");
            return dt.Distinct("PK_Utilizador");
        }

        public static void InsertUserName(string name, int userId, string creatorName)
        {
            var p_name = new SqlParameter("@name", name);
            var p_userid = new SqlParameter("@userid", userId);
            var p_creator = new SqlParameter("@creator", creatorName);

            var exists = SQL.Q(BdItem.Mysql, "select * from NomesUtilizadores where FK_Utilizador = @userid", p_userid);

            // An existing row stops the insert, so the name is not updated, and UserNameCache is
            // not touched either way.
            if (exists.Rows.Count > 0)
            {
                return;
            }

            SQL.X(BdItem.Mysql,
                "insert into NomesUtilizadores (FK_Utilizador, Nome, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) values (@userid, @name, GETDATE(), @creator, GETDATE(), @creator)",
                p_name, p_userid, p_creator);
        }

        public static bool HasManyLogins(string email)
        {
            var a = SQL.Q(BdItem.Mysql, "select Login from utilizador where email = @p1", SQL.Parameter("p1", email));
            // Zero or one matching login gives false.
            return a.Rows.Count > 1;
        }

        public static string GetLoginByEmail(string email)
        {
            var a = SQL.Q(BdItem.Mysql, "select Login from utilizador where email = @p1", SQL.Parameter("p1", email));
            // Returns an empty string when no row matches; with several matches the first row
            // returned is used, and the query sets no order.
            return a.FirstCell<string>("");
        }

        private class GoogleSignInOps
        {
            public bool Ativo { get; set; }
        }

        public static bool UsaGoogleSignIn()
        {
            var dt = SQL.Q(BdItem.NewModel, "select Model from _NewModelPersistence where Pk_NewModelPersistence = 'GOOGLESIGNIN_KEY'");
            var value = dt.FirstCell<string>("");
            // A missing or empty row means false.
            if (string.IsNullOrEmpty(value))
            {
                return false;
            }

            var model = value.FromJson<GoogleSignInOps>();
            return model.Ativo;
        }
    }
}
