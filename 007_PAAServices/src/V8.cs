/*
 * Copies each stored Atividade's Historico strings into ListaHistorico as RegistoHistorico
 * entries, one per string and in the same order. Every activity is then saved. Activities are
 * loaded through one DB session.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using MilaLia.Core.Extensions.Data;
using MembershipRolesProfiles.MembershipRolesProfilesBLL;
using PAAServices.Atividades;

namespace PAAServices
{
    class V8 : UpdateBase
    {
        protected override string Description
        {
            get { return "Passa o histório para uma lista de objetos para poderem ser guardados como Text e não String."; }
        }

        protected override int VersionNumber
        {
            get { return 8; }
        }

        protected override void Run()
        {
            using (var s = DB.GetSession())
                foreach (var a in s.Query<Atividade>().ToList().Select(x => x).ToList())
                {
                    // Without this, the Add calls below would hit a null list.
                    if (a.ListaHistorico == null)
                    {
                        a.ListaHistorico = new List<RegistoHistorico>();
                    }

                    foreach (var historico in a.Historico)
                    {
                        // Only LogText is set on each new entry, and it is appended after whatever
                        // ListaHistorico already holds.
                        a.ListaHistorico.Add(new RegistoHistorico()
                        {
                            LogText = historico
                        });
                    }

                    AtividadeService.Save(a);
                }
        }
    }
}
