using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Security;
using MembershipRolesProfiles.MembershipRolesProfilesBLL;
using MembershipRolesProfiles.Models;

namespace MembershipRolesProfiles
{
    /// <summary>
    /// An administrator's changes to the accounts of one application: through the application's Membership
    /// provider and the Roles provider, and, for what Membership cannot do (renaming a login), through the
    /// membership database of the connection string.
    /// </summary>
    public class UserAdministration
    {
        public string ConnectionString { get; }
        public string ApplicationName { get; }
        public TipoBaseDados TipoBaseDados { get; }

        /// <param name="tipoBaseDados">the kind of database (<see cref="Models.TipoBaseDados"/>)</param>
        public UserAdministration(string connectionString, string applicationName, int tipoBaseDados)
        {
            if (!Enum.IsDefined(typeof(TipoBaseDados), tipoBaseDados))
                throw new NotSupportedException("Tipo de base de dados desconhecido: " + tipoBaseDados);
            ConnectionString = connectionString;
            ApplicationName = applicationName;
            TipoBaseDados = (TipoBaseDados)tipoBaseDados;
        }

        /// <summary>The configured provider of the application, else the default one.</summary>
        private MembershipProvider Provider =>
            Membership.Providers.Cast<MembershipProvider>().FirstOrDefault(p => p.ApplicationName == ApplicationName) ?? Membership.Provider;

        /// <summary>Sets a new password without the old one: the provider resets it, then changes the reset one.</summary>
        public void ChangePassword(string userName, string newPassword)
        {
            var provider = Provider;
            var reset = provider.ResetPassword(userName, null);
            if (!provider.ChangePassword(userName, reset, newPassword))
                throw new MembershipPasswordException("A password de " + userName + " não foi alterada.");
        }

        public void ChangeLogin(string userName, string newLogin)
        {
            if (Provider.GetUser(newLogin, false) != null)
                throw new MembershipCreateUserException(MembershipCreateStatus.DuplicateUserName);
            UtilizadoresBLL.ChangeLogin(ConnectionString, userName, newLogin);
        }

        /// <summary>The roles of each user, by user id; an unknown id has none.</summary>
        public Dictionary<int, List<string>> GetRolesForUsers(IEnumerable<int> idsUsers)
        {
            var provider = Provider;
            var result = new Dictionary<int, List<string>>();
            foreach (var id in idsUsers.Distinct())
            {
                var user = provider.GetUser(id, false);
                result[id] = user == null ? new List<string>() : System.Web.Security.Roles.GetRolesForUser(user.UserName).ToList();
            }
            return result;
        }
    }
}
