/*
 * Enforces one active session per user by keeping only the latest issued token for each user in
 * the database. Constructing a Service ensures the token table exists, once per process.
 * GetSessionToken issues a fresh token and overwrites the user's stored row, so any token handed
 * out earlier stops matching. TryGetUserId accepts a token only if it decrypts, is unexpired,
 * carries the expected origin and is still the one stored for its user; ClearSessionToken deletes
 * the user's row so none of their tokens pass.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.Security;
using MilaLia.Core;
using MilaLia.Core.Shared;
using ServiceStack.DataAnnotations;
using ServiceStack.OrmLite;
using galnevex.SingleSession.Entities;

namespace galnevex.SingleSession
{
    public class Service
    {
        /// <summary>
        /// Set only after the table creation succeeds, so a failed attempt is retried by the next
        /// Service constructed.
        /// </summary>
        private static bool _dbInitialized;
       
        private void CheckDB()
        {
            if (_dbInitialized) return;
            
            try
            {
                using (var db = GetConnection().OpenDbConnection())
                {
                    db.CreateTableIfNotExists<galnevex.SingleSession.Entities.TokenSessaoUnica>();
                }
                _dbInitialized = true;   
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        private readonly string _connectionString = SQL.GetConnectionString(BdItem.ArvoreDoNatal);
        public Service()
        {
            CheckDB();
        }
        
        public OrmLiteConnectionFactory GetConnection()
        {
            return new OrmLiteConnectionFactory(_connectionString, SqlServerDialect.Provider);
        }

        #region Single Session

        public string GetSessionToken(int idUtilizador, string origin)
        {
            var token = TokenManager.CreateToken(idUtilizador, origin);
            using (var db = GetConnection().OpenDbConnection())
            {
                var entity = db.FirstOrDefault<TokenSessaoUnica>(x => x.IdUtilizador == idUtilizador);
                // A missing row means a first session for this user; the new entity keeps Id 0, so
                // Save inserts it, while a found row is updated in place.
                if (entity == null)
                    entity = new TokenSessaoUnica{
                        IdUtilizador = idUtilizador
                    };
                entity.Token = token;
                entity.ModifiedOn = DateTime.Now;
                db.Save<TokenSessaoUnica>(entity);
            }
            return token;
        }
        
        public int? TryGetUserId(string tokenStr, string origin)
        {

            if(TokenManager.ValidateToken(tokenStr) is SingleSessionToken token)
            {
                if (token.Origin != origin) return null;
                 
                using (var db = GetConnection().OpenDbConnection())
                {
                    // Lookup is by the exact token string, so a token replaced by a later
                    // GetSessionToken call finds no row and yields null.
                    var entity = db.FirstOrDefault<TokenSessaoUnica>(x => x.Token == tokenStr);
                    if (entity == null)
                        return null;
                    if (entity.IdUtilizador == token.IdUser)
                        return token.IdUser;
                }
            }
            return null;
        }
        
        public void ClearSessionToken(int idUtilizador)
        {
            using (var db = GetConnection().OpenDbConnection())
            {
                db.Delete<TokenSessaoUnica>(x => x.IdUtilizador == idUtilizador);
            }
        }

        public static bool ShouldAskForPassword(string userName)
        {
            var perfisAceites = new[]{ "Supervisor", "Administrativo", "Pessoal Administrativo", "C. Administrativo", "Executivo" };
            // True when the user holds none of the listed roles; role names must match exactly,
            // including case.
            return !Roles.GetRolesForUser(userName).Any(x => perfisAceites.Any(z => z == x));
        }

        public static bool IsCurrentUserSupervisor()
        {
            return Roles.IsUserInRole("Supervisor");
        }

        #endregion
    }
}
