/*
 * Turns on EnviarNotificacoes for every PlanoAnual whose AnoLetivo is 2016. All plans are loaded
 * through one DB session, and each match is updated in that same session. Plans of other years are
 * left untouched.
 */
using System.Linq;
using MembershipRolesProfiles.MembershipRolesProfilesBLL;
using PAAServices.PlanosAnuais;

namespace PAAServices
{
    class V10 : UpdateBase
    {
        protected override string Description
        {
            get { return "Liga as notificações."; }
        }

        protected override int VersionNumber
        {
            get { return 10; }
        }

        protected override void Run()
        {
            using (var s = DB.GetSession())
                foreach (var a in s.Query<PlanoAnual>().ToList().Select(x => x).ToList())
                {
                    if (a.AnoLetivo == 2016)
                    {
                        a.EnviarNotificacoes = true;

                        s.Update(a);
                    }
                }
        }
    }
}
