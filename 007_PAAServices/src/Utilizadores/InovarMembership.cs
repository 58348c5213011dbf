/*
 * Wraps one named ASP.NET membership provider, fetched once into a static field, for looking up,
 * creating, updating, listing and deleting accounts. CanEditCredentials and ValidateUser use the
 * default Membership provider instead.
 */
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Data;
using MilaLia.Core;
using MilaLia.Core.Extensions;
using MembershipRolesProfiles; 

namespace PAAServices.Utilizadores
{
	public class InovarMembership
	{
		public const string PROVIDER_NAME = "InovarMiretecMembershipProvider";

		/// <summary>
		/// Initialized once, when the class is first used. The provider collection's indexer gives
		/// null for an unknown name, and then every method that uses this field throws.
		/// </summary>
		private static MembershipProvider I9Provider = Membership.Providers[PROVIDER_NAME];


		public static bool CanEditCredentials()
		{
            return (Membership.Provider.Name == PROVIDER_NAME);
		}
		//-------------------------------------------------------------------------------
		public static bool UserIsSupervisorInovar(string login, string password)
		{
			if (!I9Provider.ValidateUser(login, password))
				return false;

			MembershipUser user = InovarMembership.GetUser(login);
			// Only the account whose provider key is 5 and whose password validates counts. The
			// cast requires the provider key to be an int.
			return ((int)user.ProviderUserKey == 5);
		}
		//-------------------------------------------------------------------------------
		public static MembershipUser GetUser(string login)
		{
			return I9Provider.GetUser(login, false);
		}
		//-------------------------------------------------------------------------------
		public static MembershipUser GetUser(int userId)
		{
			return I9Provider.GetUser(userId, false);
		}
		//-------------------------------------------------------------------------------
		public static MembershipUser CreateUser(string login, string password, string email)
		{
			MembershipCreateStatus status;
			// Question and answer are empty, the user is approved, and the provider picks the key;
			// any status other than Success is thrown as a MembershipCreateUserException.
			MembershipUser user = I9Provider.CreateUser(login, password, email, "", "", true, null, out status);
			if (status != MembershipCreateStatus.Success)
				throw new MembershipCreateUserException(status);
			return user;
		}
		//-------------------------------------------------------------------------------
		public static void UpdateUser(MembershipUser user)
		{
			I9Provider.UpdateUser(user);
		}
		//-------------------------------------------------------------------------------
		public static MembershipUserCollection GetAllUsers()
		{
			int totalRecords;
			// Returns only the first page, of up to 100000 users; the total count is discarded.
			return I9Provider.GetAllUsers(0, 100000, out totalRecords);
		}
		//-------------------------------------------------------------------------------
		public static IEnumerable<MembershipUser> GetAllUsersInRole(string role)
		{
			// Names come from the default role provider. The result is lazy, so each enumeration
			// looks up every user again.
			return Roles.GetUsersInRole(role).Select(x => I9Provider.GetUser(x, false));
		}
		//-------------------------------------------------------------------------------
		public static void DeleteUser(int pkUtilizador)
		{
			var user = InovarMembership.GetUser(pkUtilizador);
			if (user != null)
				I9Provider.DeleteUser(user.UserName, false);
		}
		//-------------------------------------------------------------------------------
		public static bool ValidateUser(string login, string password)
		{
			// Validates against the default provider, not I9Provider.
			return Membership.ValidateUser(login, password);
		}

		
	}
}
