/*
 * Manages annual plans stored through SisoDb. It saves plans, looks them up by id or school year,
 * and deletes them together with dependent activities and structures. It also handles each plan's
 * objectives, recovered multi-year proposals and attachments. Lookups by id or year return a new
 * PlanoAnual when nothing matches, so callers test IsNew instead of null. Attachments span two
 * stores: the file goes through FicheiroService, a PublicacaoAnexo record is linked to it by
 * IdAnexo, and the file ID is listed in the plan's Anexos. Objective edits are pushed into saved
 * activity answers by remapping item IDs.
 */
using PAAServices.Atividades;
using PAAServices.Estruturas;
using PAAServices.Ficheiros;
using PAAServices.PlanosAnuais;
using PAAServices.Questionarios;
using PAAServices.Utilizadores;
using SisoDb;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PAAServices.PlanosAnuais
{
    public partial class PlanoAnualService
    {
        public static PlanoAnual Save(PlanoAnual p)
        {
            using (ISession ses = DB.GetSession())
            {
                // Id 0 means insert. Otherwise the stored plan is updated.
                if (p.IsNew())
                    ses.Insert(p);
                else
                    ses.Update(p);
            }
            return p;
        }
        public static List<PlanoAnual> Get()
        {
            using (ISession ses = DB.GetSession())
            {
                return ses.
                        Query<PlanoAnual>().
                        ToList().
                        Select(x => { return x; }).
                        ToList();
            }
        }
        public static PlanoAnual Get(int idPlano)
        {
            using (ISession ses = DB.GetSession())
            {
                var p = ses.
                        Query<PlanoAnual>().
                        Where(x => x.Id == idPlano).
                        FirstOrDefault();
                // No match returns an empty PlanoAnual, whose IsNew is true.
                if (p != null)
                    return p;
                return new PlanoAnual();
            }
        }

        public static PlanoAnual GetByAnoLetivo(int anoLetivo)
        {
            using (ISession ses = DB.GetSession())
            {
                // When several plans share a year, the first one returned is used.
                var p = ses.
                        Query<PlanoAnual>().
                        Where(x => x.AnoLetivo == anoLetivo).
                        FirstOrDefault();
                if (p != null)
                    return p;
                return new PlanoAnual();
            }
        }

        public static void AddPlurianual(int anoLetivo, PropostaPlurianualRecuperada rPlurianual)
        {
            using (ISession ses = DB.GetSession())
            {
                // First throws when no plan exists for the year.
                var plano = ses.
                        Query<PlanoAnual>().
                        Where(x => x.AnoLetivo == anoLetivo).
                        ToList().First();
                plano.PropostaRecuperadas.Add(rPlurianual);
                // Saves through Save, which opens its own session while this one is still open.
                Save(plano);
            }
        }

        public static List<PropostaPlurianualRecuperada> GetAtividadesRecuperadas(int anoLetivo)
        {
            using (ISession ses = DB.GetSession())
            {
                // Also throws when the year has no plan.
                return ses.
                        Query<PlanoAnual>().
                        Where(x => x.AnoLetivo == anoLetivo).
                        ToList().
                        First().
                        PropostaRecuperadas;
            }
        }

        public static List<ObjetivoPlanoAnual> GetObjetivos(int idPlano, List<string> lObjsText)
        {
            using (ISession ses = DB.GetSession())
            {
                // Flattens the objectives of the plan with this id, orders them by Ordem and keeps
                // those whose Descricao appears in lObjsText. Matching is on exact text.
                return ses.
                        Query<PlanoAnual>().
                        Where(x => x.Id == idPlano).
                        ToList().
                        SelectMany(x => { return x.Objetivos; }).
                        OrderBy(x => x.Ordem).
                        ToList().
                        Where(x => lObjsText.Contains(x.Descricao)).
                        Select(x => { return x; }).
                        ToList();
            }
        }

        public static void Delete(PlanoAnual p)
        {
            using (ISession ses = DB.GetSession())
            {
                // Removes the plan's activities, then the plan itself, then every Estrutura of the
                // same school year, all within one session.
                ses.DeleteByQuery<Atividade>(x => x.IDPlanoAnual == p.Id);
                ses.DeleteByQuery<PlanoAnual>(x => x.Id == p.Id);
                ses.DeleteByQuery<Estrutura>(x => x.AnoLetivo == p.AnoLetivo);
            }
        }

        public static Dictionary<int, string> GetAnosDisponiveis(Perfil p)
        {
            var l = new Dictionary<int, string>();
            using (ISession ses = DB.GetSession())
            {
                var lPlanos = ses.Query<PlanoAnual>().ToList();
                foreach (var plano in lPlanos)
                {
                    // Profile ID 5 only sees plans marked DisponovelParaConsulta. Profile 1 needs
                    // AceitaPropostas or AceitaAvaliacoes. Any other profile sees every plan.
                    if (p.ID == 5 && !plano.DisponovelParaConsulta)
                        continue;
                    if (p.ID == 1 && !plano.AceitaPropostas && !plano.AceitaAvaliacoes)
                        continue;
                    // Keyed by year, so a year repeated across plans keeps one entry. For
                    // AnoLetivo 2023 the label is "2023/2024".
                    l[plano.AnoLetivo] = 
                        plano.AnoLetivo.ToString() + 
                        "/" +
                        (plano.AnoLetivo + 1).ToString();
                }
            }
            return l;
        }

        public static void RecoverObjetivosPAAnterior(int anoletivo)
        {
            // A missing earlier plan ends the process with nothing saved. Otherwise the objectives
            // are appended, not merged, so running this twice copies them again.
            var novoPlano = GetByAnoLetivo(anoletivo);
            //try to find a plano with anoletivo -1
            var planoAnterior = GetByAnoLetivo(anoletivo - 1);
            //Se não existir, terminar processo
            if (planoAnterior.IsNew())
                return;
            //Se existir, copiar objetivos, e gravar noVO
            novoPlano.Objetivos.AddRange(planoAnterior.Objetivos);
            Save(novoPlano);
        }

        public static List<AnexoPlano> GetAnexosPlano(int idPlano)
        {
            var plano = PlanoAnualService.Get(idPlano);
            // Files come from FicheiroService and publication records from GetDescricoesAnexo,
            // both looked up by the plan's Anexos IDs.
            var ficheiros = FicheiroService.Get(plano.Anexos);
            var publicacoes = PlanoAnualService.GetDescricoesAnexo(plano.Anexos);
            List<AnexoPlano> l = new List<AnexoPlano>();
            foreach (var ficheiro in ficheiros)
            {
                var row = publicacoes.Find(x => x.IdAnexo == ficheiro.ID);
                // A file without a publication record is paired with a new, empty PublicacaoAnexo.
                if (row == null)
                    row = new PublicacaoAnexo();
                l.Add(new AnexoPlano { rFicheiro = ficheiro, rPublicacao = row });
            }
            return l;
        }

        /// <summary>
        /// The publication records of these attachments (by IdAnexo).
        /// </summary>
        public static List<PublicacaoAnexo> GetDescricoesAnexo(List<int> idsAnexos)
        {
            using (ISession ses = DB.GetSession())
            {
                return ses.Query<PublicacaoAnexo>().Where(x => idsAnexos.Contains(x.IdAnexo)).ToList();
            }
        }

        public static AnexoPlano SaveAnexoPlano(AnexoPlano anexo, int idPlano)
        {
            // The file is saved first so its ID exists before the publication record is linked to
            // it through IdAnexo.
            var f = FicheiroService.Save(anexo.rFicheiro);
            anexo.rFicheiro.ID = f.ID;
            anexo.rPublicacao.DataPublicacao = DateTime.Now;
            using (ISession ses = DB.GetSession())
            {
                // IdAnexo is set only on insert. An existing publication keeps its link and gets
                // the new DataPublicacao.
                if (anexo.rPublicacao.IsNew())
                {
                    anexo.rPublicacao.IdAnexo = anexo.rFicheiro.ID;
                    ses.Insert(anexo.rPublicacao);
                }
                else
                    ses.Update(anexo.rPublicacao);
            }
            var plano = PlanoAnualService.Get(idPlano);
            // The file ID is appended to the plan's Anexos on every call, including when the
            // attachment already existed.
            plano.Anexos.Add(anexo.rFicheiro.ID);
            PlanoAnualService.Save(plano);
            return anexo;
        }

        public static void DeleteAnexoPlano(AnexoPlano anexo, int idPlano)
        {
            PAAServices.Ficheiros.FicheiroService.Delete(anexo.rFicheiro.ID);
            using (ISession ses = DB.GetSession())
            {
                // Removes the publication record by its own Id, after the file has been deleted.
                ses.DeleteByQuery<PublicacaoAnexo>(x => x.Id == anexo.rPublicacao.Id);
            }
        }

        public static void UpdateObjectivosNasRespostas(int idPlano, Dictionary<string, string> itensAtualizar)
        {
            var activ = AtividadeService.Get(idPlano);
            foreach (var at in activ)
            {
                // Only activities whose questionnaire has an ObjetivosProjEdu answer are touched.
                // Each item ID found as a key in itensAtualizar is replaced by its value, so
                // {"a":"b"} turns an item "a" into "b". The activity is saved even when nothing
                // changed.
                if (at.Questionario.ContainsKey(Proposta.ObjetivosProjEdu))
                {
                    foreach (var item in at.Questionario[Proposta.ObjetivosProjEdu])
                        if(itensAtualizar.ContainsKey(item.ID))
                            item.ID = itensAtualizar[item.ID];
                    AtividadeService.Save(at);
                }
            }
        }
    }
}
