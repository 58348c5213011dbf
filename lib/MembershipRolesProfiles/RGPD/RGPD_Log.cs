namespace MembershipRolesProfiles.RGPD
{
    // The RGPD (GDPR) access log: the callers so far only pass these along (004's RGPD_Helper, not yet in
    // the build, fills and saves them), so they hold no members yet.

    /// <summary>A person whose data was seen, or the user who saw it.</summary>
    public class RGPD_LOG_Entidade { }

    /// <summary>One access: who saw which fields of whom.</summary>
    public class RGPD_Log { }
}
