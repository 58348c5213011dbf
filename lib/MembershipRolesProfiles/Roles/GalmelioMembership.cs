using System.Web.Security;

namespace MembershipRolesProfiles.Roles
{
    /// <summary>The accounts of the Galmelio membership provider (the default provider when it is not configured).</summary>
    public static class GalmelioMembership
    {
        public const string PROVIDER_NAME = "GalmelioMiretecMembershipProvider";

        private static MembershipProvider Provider => Membership.Providers[PROVIDER_NAME] ?? Membership.Provider;

        public static MembershipUserCollection GetAllUsers()
        {
            int total;
            return Provider.GetAllUsers(0, int.MaxValue, out total);
        }
    }
}
