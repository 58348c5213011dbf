/*
 * Replaces "Periodo" with "Período" in the text of each Calendarizacao answer of every stored
 * Atividade. Activities are read through one DB session. Only those whose questionnaire has a
 * Calendarizacao entry are changed and saved with AtividadeService.Save.
 */
using System;
using System.Linq;
using MilaLia.Core.Extensions.Data;
using MembershipRolesProfiles.MembershipRolesProfilesBLL;
using PAAServices.Atividades;

namespace PAAServices
{
    class V7 : UpdateBase
    {
        protected override string Description
        {
            get { return "Corrige a resposta de 'periodo' para 'período'."; }
        }

        protected override int VersionNumber
        {
            get { return 7; }
        }

        protected override void Run()
        {
            using (var s = DB.GetSession())
                foreach (var a in s.Query<Atividade>().ToList().Select(x => x).ToList())
                {
                    if (a.Questionario.ContainsKey(PAAServices.Questionarios.Proposta.Calendarizacao))
                    {
                        var questionario = a.Questionario[PAAServices.Questionarios.Proposta.Calendarizacao];
                        // String.Replace is case-sensitive, so a lowercase "periodo" is left as it
                        // is. A null ValorText would throw here.
                        questionario.ForEach(x => x.ValorText = x.ValorText.Replace("Periodo", "Período"));

                        a.Questionario[PAAServices.Questionarios.Proposta.Calendarizacao] = questionario;

                        AtividadeService.Save(a);
                    }
                }
        }
    }
}
