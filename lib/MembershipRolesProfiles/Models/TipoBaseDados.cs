namespace MembershipRolesProfiles.Models
{
    /// <summary>The kind of membership database a <see cref="UserAdministration"/> works on (callers pass 1).</summary>
    public enum TipoBaseDados
    {
        SqlClient = 1
    }
}
