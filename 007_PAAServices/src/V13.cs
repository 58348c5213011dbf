/*
 * Rewrites the displayed names in each activity's Dinamizadores answers so they come from the
 * user-name cache. For every plan's school year it loads all activities and resolves each answer's
 * ID as an integer user id through InovarMembership. It then replaces ValorText with the full name
 * for that user's ProviderUserKey.
 */
using PAAServices.Atividades;
using PAAServices.PlanosAnuais;
using PAAServices.Questionarios;
using static PAAServices.Questionarios.PerguntaComRespostas;
using PAAServices.Utilizadores;
using System.Linq;
using System.Web.Security;

namespace PAAServices
{
    internal class V13 : UpdateBase
    {
        protected override string Description
        {
            get { return "Corrige nomes dos dinamizadores."; }
        }

        protected override int VersionNumber
        {
            get { return 13; }
        }

        protected override void Run()
        {
            using (var s = DB.GetSession())
                foreach (var plano in s.Query<PlanoAnual>().ToList().Select(x => x).ToList())
                {
                    foreach (var atividade in AtividadeService.GetAllData(plano.AnoLetivo, false))
                    {
                        var dinamizadores = atividade.Questionario[Proposta.Dinamizadores];

                        foreach (var dinamizador in dinamizadores)
                        {
                            // int.Parse throws if an answer ID is not a whole number. Answers
                            // whose user is not found keep their old text.
                            var membership = InovarMembership.GetUser(int.Parse(dinamizador.ID));

                            if (membership != null)
                            {
                                dinamizador.ValorText = UserNameCache.GetUserFullName(membership.ProviderUserKey);
                            }
                        }

                        // The edited list is assigned back and the activity is saved even when no
                        // name changed.
                        atividade.Questionario[Proposta.Dinamizadores] = dinamizadores;

                        AtividadeService.Save(atividade);
                    }
                }
        }
    }
}
