/*
 * Synchronises the stored Turma (class) documents for a school year from four source data layers,
 * one for each Application value (alunos, profissional, recorrente, efa), and also offers plain
 * save, read and delete through SisoDb sessions. SincTurmasEAlunos is the entry point. It syncs
 * schools first, optionally refreshes the year's period dates, then calls the chosen GetTurmas*
 * readers. Each reader maps source rows to new Turma objects, reuses the stored Id when a class
 * with the same ExternalID and App already exists, inserts only the unmatched ones and fills in
 * the class director's platform user id. Students are then attached according to App, and every
 * class is saved again. Every method opens and disposes its own session.
 */
using InovarDal;
using InovarDal.DALEducacaoFormacaoAdultos;
using InovarDal.DALENSINOBASICO;
using InovarDal.DALIDENT;
using BriteRix.DAL;
using InovarRecorrenteDAL.DAL;
using PAAServices.Anos;
using PAAServices.Escolas;
using EscolaService = PAAServices.Escolas.EscolaService;
using PAAServices.Momentos;
using PAAServices.PlanosAnuais;
using PAAServices.Utilizadores;
using SisoDb;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.ApplicationServices;

namespace PAAServices.Turmas
{
    public class TurmaService
    {
        /// <summary>
        /// The choice between insert and update depends only on t.IsNew(). The same instance is
        /// returned, so callers see any changes the session makes to it.
        /// </summary>
        public static Turma Save(Turma t)
        {
            using (ISession session = DB.GetSession())
            {
                if (t.IsNew())
                    session.Insert<Turma>(t);
                else
                    session.Update<Turma>(t);
            }
            return t;
        }

        public static List<Turma> Get(int anoLetivo)
        {
            // The filter on AnoLetivo runs in the store. The list is fully materialised before the
            // session is disposed, so callers can still use the result afterwards.
            using (ISession session = DB.GetSession())
            {
                var turmas = session.Query<Turma>().Where(x => x.AnoLetivo == anoLetivo).ToList()
                                    .Select(x => x).ToList();

                return turmas;
            }
        }

        public static Turma Get(int externalId, Application app)
        {
            using (ISession session = DB.GetSession())
            {
                // Only ExternalID is filtered in the store; App is matched in memory afterwards.
                // Find returns the first class with that App, or null when there is none.
                var turmas = session.Query<Turma>().Where(x => x.ExternalID == externalId).ToList();
                var turmasa = turmas.Select(x => x).ToList();
                return turmasa.Find(x => x.App == app);
            }
        }
        /// <summary>
        /// The stored classes with these Ids; an Id with no class is skipped.
        /// </summary>
        public static List<Turma> GetByIds(IEnumerable<int> ids)
        {
            using (ISession session = DB.GetSession())
            {
                // ToList runs inside the using block, so the documents are loaded before the
                // session closes.
                return session.GetByIds<Turma>(ids.ToArray()).ToList();
            }
        }
        public static void Delete(Turma t)
        {
            using (ISession session = DB.GetSession())
            {
                // Only t.Id is used; the rest of t is ignored, and nothing is removed when no
                // stored class has that Id.
                session.DeleteByQuery<Turma>(x => x.Id == t.Id);
            }
        }

        /// <summary>
        /// Reads the source classes whose AnoLectivo equals anoLetivo and returns one Turma per row
        /// whose Fk_Ano is a known Level. Rows already stored come back with their stored Id but
        /// are not updated here; only unmatched rows are inserted.
        /// </summary>
        public static List<Turma> GetTurmasProfissional(int anoLetivo, List<PAAServices.Escolas.Escola> escolas)
        {

            List<Turma> res = new List<Turma>();
            BriteRix.DAL.TurmaCollection turmas = new BriteRix.DAL.TurmaCollection().Where(BriteRix.DAL.Turma.Columns.AnoLectivo, anoLetivo).Load();
            // All school-group rows are loaded once, so each class can be resolved to a school
            // name in memory instead of querying once per row.
            var estagios = new EscolasAgrupamentoCollection().Load().GetList();
            // Used only for key lookups. ToDictionary throws if Level.All contains the same ID
            // twice.
            Dictionary<int, int> levels = Level.All.ToDictionary(k => k.ID, v => v.OrdemDeVisualizacao);

            var idsProfessorsDT = turmas.Select(x => x.Fk_ProfessorDirectorTurma).Distinct();
            // Maps each distinct director professor to their platform user. ToDictionary throws if
            // one professor has more than one link row.
            var dtplataformaids = new LigacaoUtilizadorProfessorCollection().Where(LigacaoUtilizadorProfessor.Columns.Fk_Professor, SubSonic.Comparison.In, idsProfessorsDT).Load()
                .ToDictionary(x => x.Fk_Professor, f => f.Fk_Utilizador);

                using (ISession session = DB.GetSession())
                {
                    foreach (var t in turmas)
                    {
                        // Runs one store query per source row. The match needs both ExternalID and
                        // App, so the same ExternalID coming from another source is treated as a
                        // different class.
                        var turma = session.Query<Turma>().Where(x => x.ExternalID == t.Pk_Turma && x.App == Application.profissional).ToList().Select(x => x).ToList();
                        // Example: no stored match gives id 0, which later causes an insert. Two
                        // stored matches give the Id of the first.
                        var id = turma.Count == 0 ? 0 : turma.First().Id;

                        if (levels.ContainsKey(t.Fk_Ano))
                        {
                            var eTurma = estagios.Find(x => x.Pk_EscolaAgrupamento == t.Fk_EscolaAgrupamento);

                            Turma novaTurma = new Turma
                            {
                                Id = id,
                                Ano = Level.GetLevelByID(t.Fk_Ano),
                                AnoLetivo = anoLetivo,
                                Escola = eTurma == null ? null : escolas.FirstOrDefault(x => x.Nome == eTurma.NomeEscola),
                                Nome = t.Designacao,
                                App = Application.profissional,
                                ExternalID = t.Pk_Turma,
                            };

                            // Directors with no platform link leave IdUtilizadorDT at its default.
                            // Here the id is set before the insert, so a new class is stored with
                            // it.
                            if (dtplataformaids.ContainsKey(t.Fk_ProfessorDirectorTurma))
                            {
                                novaTurma.IdUtilizadorDT = dtplataformaids[t.Fk_ProfessorDirectorTurma]; //obter o id do utilizador nesta plataforma
                            }

                            if(id == 0)
                                session.Insert<Turma>(novaTurma);

                            res.Add(novaTurma);
                        }

                    }
                }
            return res;
        }

        /// <summary>
        /// Same mapping as the vocational reader. It also skips rows whose Fk_Escola is 0, and it
        /// finds the school group through Fk_Escola instead of Fk_EscolaAgrupamento.
        /// </summary>
        public static List<Turma> GetTurmasAlunos(int anoLetivo, List<PAAServices.Escolas.Escola> escolas)
        {
            List<Turma> res = new List<Turma>();
            var turmas = new InovarDal.DALENSINOBASICO.TurmaCollection().Where(InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo, anoLetivo).Load();
            var estagios = new EscolasAgrupamentoCollection().Load().GetList();
            Dictionary<int, int> levels = Level.All.ToDictionary(k => k.ID, v => v.OrdemDeVisualizacao);

            var idsProfessorsDT = turmas.Select(x => x.Fk_ProfessorDirectorTurma).Distinct();
            var dtplataformaids = new LigacaoUtilizadorProfessorCollection().Where(LigacaoUtilizadorProfessor.Columns.Fk_Professor, SubSonic.Comparison.In, idsProfessorsDT).Load()
                .ToDictionary(x => x.Fk_Professor, f => f.Fk_Utilizador);

            using (ISession session = DB.GetSession())
            {
                foreach (var t in turmas)
                {
                    var turma = session.Query<Turma>().Where(x => x.ExternalID == t.Pk_Turma && x.App == Application.alunos).ToList().Select(x => x).ToList();
                    var id = turma.Count == 0 ? 0 : turma.First().Id;
                    if (levels.ContainsKey(t.Fk_Ano) && t.Fk_Escola != 0)
                    {
                        var eTurma = estagios.Find(x => x.Pk_EscolaAgrupamento == t.Fk_Escola);
                        Turma novaTurma = new Turma
                        {
                            Id = id,
                            Ano = Level.GetLevelByID(t.Fk_Ano),
                            AnoLetivo = anoLetivo,
                            Escola = eTurma == null ? null : escolas.FirstOrDefault(x => x.Nome == eTurma.NomeEscola),
                            Nome = t.Designacao,
                            App = Application.alunos,
                            ExternalID = t.Pk_Turma

                        };

                        // The insert happens before IdUtilizadorDT is assigned. A newly inserted
                        // class therefore gets the director id only when SincTurmasEAlunos saves
                        // it again.
                        if (id == 0)
                            session.Insert<Turma>(novaTurma);

                        if (dtplataformaids.ContainsKey(t.Fk_ProfessorDirectorTurma))
                        {                           
                            novaTurma.IdUtilizadorDT = dtplataformaids[t.Fk_ProfessorDirectorTurma]; //obter o id do utilizador nesta plataforma
                        }

                        res.Add(novaTurma);
                    }

                }
            }
            return res;
        }

        /// <summary>
        /// Every class from this source gets the same school. The school is found through the
        /// Escola record with key 1: its CodigoEscola selects an EscolasMISI row, and that row's
        /// Nome is matched against escolas.
        /// </summary>
        public static List<Turma> GetTurmasRecorrente(int anoLetivo, List<PAAServices.Escolas.Escola> escolas)
        {
            List<Turma> res = new List<Turma>();
            var turmas = new InovarRecorrenteDAL.DAL.TurmaCollection().Where(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo, anoLetivo).Load();
            var escola = new InovarRecorrenteDAL.DAL.Escola(1);
            var misi = new InovarRecorrenteDAL.DAL.EscolasMISI(InovarRecorrenteDAL.DAL.EscolasMISI.Columns.Cod_Escola, escola.CodigoEscola);
            Dictionary<int, int> levels = Level.All.ToDictionary(k => k.ID, v => v.OrdemDeVisualizacao);
            var idsProfessorsDT = turmas.Select(x => x.Fk_ProfessorDirectorTurma).Distinct();
            var dtplataformaids = new LigacaoUtilizadorProfessorCollection().Where(LigacaoUtilizadorProfessor.Columns.Fk_Professor, SubSonic.Comparison.In, idsProfessorsDT).Load()
                .ToDictionary(x => x.Fk_Professor, f => f.Fk_Utilizador);

            using (ISession session = DB.GetSession())
            {
                foreach (var t in turmas)
                {
                    var turma = session.Query<Turma>().Where(x => x.ExternalID == t.Pk_Turma && x.App == Application.recorrente).ToList().Select(x => x).ToList();
                    var id = turma.Count == 0 ? 0 : turma.First().Id;
                    // Only the Level check filters rows here; there is no school-id condition as
                    // in the other readers.
                    if (levels.ContainsKey(t.Fk_Ano))
                    {
                        Turma novaTurma = new Turma
                        {
                            Id = id,
                            Ano = Level.GetLevelByID(t.Fk_Ano),
                            AnoLetivo = anoLetivo,
                            Escola = escolas.FirstOrDefault(x => x.Nome == misi.Nome),
                            Nome = t.Designacao,
                            App = Application.recorrente,
                            ExternalID = t.Pk_Turma
                        };

                        if (id == 0)
                            session.Insert<Turma>(novaTurma);

                        if (dtplataformaids.ContainsKey(t.Fk_ProfessorDirectorTurma))
                        {
                            novaTurma.IdUtilizadorDT = dtplataformaids[t.Fk_ProfessorDirectorTurma]; //obter o id do utilizador nesta plataforma
                        }

                        res.Add(novaTurma);
                    }

                }
            }
            return res;
        }

        /// <summary>
        /// The source rows are filtered by Termo being false, not by year. Every class read gets
        /// anoLetivo and Level.EFA, and no Level check is made.
        /// </summary>
        public static List<Turma> GetTurmasEFA(int anoLetivo, List<PAAServices.Escolas.Escola> escolas)
        {
            List<Turma> res = new List<Turma>();
            InovarDal.DALEducacaoFormacaoAdultos.TurmaCollection turmas = new InovarDal.DALEducacaoFormacaoAdultos.TurmaCollection().Where(InovarDal.DALEducacaoFormacaoAdultos.Turma.Columns.Termo, false).Load();
            var estagios = new EscolasAgrupamentoCollection().Load().GetList();
            Dictionary<int, int> levels = Level.All.ToDictionary(k => k.ID, v => v.OrdemDeVisualizacao);

            var idsProfessorsDT = turmas.Select(x => x.Fk_ProfessorDirectorTurma).Distinct();
            var dtplataformaids = new LigacaoUtilizadorProfessorCollection().Where(LigacaoUtilizadorProfessor.Columns.Fk_Professor, SubSonic.Comparison.In, idsProfessorsDT).Load()
                .ToDictionary(x => x.Fk_Professor, f => f.Fk_Utilizador);

            using (ISession session = DB.GetSession())
            {
                foreach (var t in turmas)
                {
                    var turma = session.Query<Turma>().Where(x => x.ExternalID == t.Pk_Turma && x.App == Application.efa).ToList().Select(x => x).ToList();
                    var id = turma.Count == 0 ? 0 : turma.First().Id;

                    if (t.Fk_Escola != 0)
                    {
                        var eTurma = estagios.Find(x => x.Pk_EscolaAgrupamento == t.Fk_Escola);
                        // The display name is built from the source fields. Example: Nome "A",
                        // Designacao "B", Inicio in 2020 and Fim in 2022 give "A - B (2020/2022)".
                        // With Designacao "" the result is "A (2020/2022)".
                        string turmaNomeEFA = t.Nome;

                        if (t.Designacao != "")
                            turmaNomeEFA += " - " + t.Designacao;

                        turmaNomeEFA += " (" + t.Inicio.Year + "/" + t.Fim.Year + ")";

                        Turma novaTurma = new Turma
                        {
                            Id = id,
                            Ano = Level.EFA,
                            AnoLetivo = anoLetivo,
                            Escola = eTurma == null ? null : escolas.FirstOrDefault(x => x.Nome == eTurma.NomeEscola),
                            Nome = turmaNomeEFA,
                            App = Application.efa,
                            ExternalID = t.Pk_Turma,
                        };

                        if (id == 0)
                            session.Insert<Turma>(novaTurma);

                        if (dtplataformaids.ContainsKey(t.Fk_ProfessorDirectorTurma))
                        {                            
                            novaTurma.IdUtilizadorDT = dtplataformaids[t.Fk_ProfessorDirectorTurma]; //obter o id do utilizador nesta plataforma
                        }

                        res.Add(novaTurma);
                    }


                }
            }
            return res;
        }

        /// <summary>
        /// The order of steps matters. Schools are synced before escolas is read, dates are updated
        /// before classes, and classes must exist before students are attached and the final Save
        /// runs.
        /// </summary>
        public static void SincTurmasEAlunos(int anoLetivo, bool temAlunos, bool temPro, bool temRec, bool temEFA, bool atualizaDatas)
        {
            // Runs first so that EscolaService.Get below already includes any school added by this
            // sync. That lets the readers match class schools by name.
            EscolaService.SincEscolas(temAlunos, temPro, temRec);

            #region Datas
            // Dates are refreshed only when the basic-education source is enabled and
            // atualizaDatas is set. Otherwise no plan or momento is touched.
            if (temAlunos && atualizaDatas)
            {
                // Loaded by key 1. It is read only in the branch for years from 2019 on, to choose
                // between semester organisations and fixed periods.
                InovarDal.DALIDENT.Escola e = new InovarDal.DALIDENT.Escola(1);

                if (anoLetivo < 2019)
                {
                    // For years before 2019, the three period start and end dates are copied onto
                    // the year's annual plan from the AnoLectivo row whose Ano equals anoLetivo.
                    // The plan is then saved.
                    PlanoAnual plano = PlanoAnualService.GetByAnoLetivo(anoLetivo);

                    InovarDal.DALIDENT.AnoLectivo ano = new InovarDal.DALIDENT.AnoLectivo(InovarDal.DALIDENT.AnoLectivo.Columns.Ano, anoLetivo);

                    plano.inicio1p = new DateTime?(ano.P1DataInicio);
                    plano.inicio2p = new DateTime?(ano.P2DataInicio);
                    plano.inicio3p = new DateTime?(ano.P3DataInicio);
                    plano.fim1p = new DateTime?(ano.P1DataFim);
                    plano.fim2p = new DateTime?(ano.P2DataFim);
                    plano.fim3p = new DateTime?(ano.P3DataFim);

                    PlanoAnualService.Save(plano);
                }
                else
                {
                    if (e.UsaSemestres)
                    {
                        // Only available organisations are kept. Their periods are loaded
                        // together, and intercalar periods are removed so that only main periods
                        // become momentos.
                        var organizacoes = InovarDal.DataAcessFactorys.OrganizacaoFactory.GetByAnoLetivo(anoLetivo).Where(x => x.Disponivel == true);
                        var periodos = InovarDal.DataAcessFactorys.OrganizacaoFactory.GetAllPeriodos(organizacoes.Select(x => x.Id).ToList());

                        periodos.RemoveAll(x => x.Intercalar == true);

                        var momentos = PAAServices.Momentos.MomentosService.Get(anoLetivo);

                        foreach (InovarDal.IdentOrmModel.OrganizacaoPeriodo periodo in periodos)
                        {
                            var org = organizacoes.FirstOrDefault(x => x.Id == periodo.IdOrganizacao);
                            // Momentos are matched to periods by Designacao. A period with no
                            // match adds a new momento, and a match is updated in place. Momentos
                            // whose designation matches no period are left unchanged and are saved
                            // again as they are.
                            var f = momentos.FirstOrDefault(x => x.Designacao == periodo.Designacao);

                            if (f == null)
                            {
                                momentos.Add(new PAAServices.Momentos.Momento()
                                {
                                    AnoLetivo = anoLetivo,
                                    Ativo = org.Disponivel,
                                    Designacao = periodo.Designacao,
                                    Inicio = periodo.Inicio,
                                    Fim = periodo.Fim

                                });
                            }
                            else
                            {
                                f.Ativo = org.Disponivel;
                                f.Inicio = periodo.Inicio;
                                f.Fim = periodo.Fim;
                            }
                        }

                        // The whole list, both existing and new momentos, is passed to one Save
                        // call.
                        PAAServices.Momentos.MomentosService.Save(momentos);
                    }
                    else
                    {
                        InovarDal.DALIDENT.AnoLectivo ano = new InovarDal.DALIDENT.AnoLectivo(InovarDal.DALIDENT.AnoLectivo.Columns.Ano, anoLetivo);

                        // Without semesters, the three periods are built from the AnoLectivo
                        // dates. Their designations must match those of stored momentos, or
                        // duplicates are added on each run.
                        List<InovarDal.IdentOrmModel.OrganizacaoPeriodo> periodos = new List<InovarDal.IdentOrmModel.OrganizacaoPeriodo>();
                        periodos.Add(new InovarDal.IdentOrmModel.OrganizacaoPeriodo() { Id = 1, Designacao = "1.º Período", Inicio = ano.P1DataInicio, Fim = ano.P1DataFim });
                        periodos.Add(new InovarDal.IdentOrmModel.OrganizacaoPeriodo() { Id = 2, Designacao = "2.º Período", Inicio = ano.P2DataInicio, Fim = ano.P2DataFim });
                        periodos.Add(new InovarDal.IdentOrmModel.OrganizacaoPeriodo() { Id = 3, Designacao = "3.º Período", Inicio = ano.P3DataInicio, Fim = ano.P3DataFim });

                        var momentos = PAAServices.Momentos.MomentosService.Get(anoLetivo);

                        foreach (InovarDal.IdentOrmModel.OrganizacaoPeriodo periodo in periodos)
                        {
                            var f = momentos.FirstOrDefault(x => x.Designacao == periodo.Designacao);

                            if (f == null)
                            {
                                // A new momento is always active and takes the dates of the period
                                // chosen by its Id (1, 2 or 3).
                                if (periodo.Id == 1)
                                    momentos.Add(new PAAServices.Momentos.Momento()
                                    {
                                        AnoLetivo = anoLetivo,
                                        Ativo = true,
                                        Designacao = periodo.Designacao,
                                        Inicio = ano.P1DataInicio,
                                        Fim = ano.P1DataFim

                                    });
                                if (periodo.Id == 2)
                                    momentos.Add(new PAAServices.Momentos.Momento()
                                    {
                                        AnoLetivo = anoLetivo,
                                        Ativo = true,
                                        Designacao = periodo.Designacao,
                                        Inicio = ano.P2DataInicio,
                                        Fim = ano.P2DataFim

                                    });
                                if (periodo.Id == 3)
                                    momentos.Add(new PAAServices.Momentos.Momento()
                                    {
                                        AnoLetivo = anoLetivo,
                                        Ativo = true,
                                        Designacao = periodo.Designacao,
                                        Inicio = ano.P3DataInicio,
                                        Fim = ano.P3DataFim

                                    });
                            }
                            else
                            {
                                // Existing momentos get only new dates; their Ativo value is kept.
                                // The semester branch, by contrast, also resets Ativo.
                                f.Inicio = periodo.Inicio;
                                f.Fim = periodo.Fim;
                            }
                        }

                        PAAServices.Momentos.MomentosService.Save(momentos);
                    }
                }
            }
            #endregion

            // Read after SincEscolas, so the readers see the synced schools.
            var escolas = EscolaService.Get();
            // Collects classes from all enabled sources. Each flag adds its reader's result
            // independently, so with every flag false nothing is saved.
            var novasTurmas = new List<Turma>();

            if (temAlunos)
                novasTurmas.AddRange(GetTurmasAlunos(anoLetivo, escolas));

            if (temPro)
                novasTurmas.AddRange(GetTurmasProfissional(anoLetivo, escolas));

            if (temRec)
                novasTurmas.AddRange(GetTurmasRecorrente(anoLetivo, escolas));

            if(temEFA)
                novasTurmas.AddRange(GetTurmasEFA(anoLetivo, escolas));


            // Each class gets its students from the reader that matches its App, and is then
            // saved. Classes that carried a stored Id are updated, which is how the readers'
            // matches receive their new names, schools and director ids.
            foreach (var novaTurma in novasTurmas)
            {
                switch(novaTurma.App)
                {
                    case Application.alunos:
                        // The class's current Alunos list is passed along with ExternalID. For
                        // classes built by the readers, this is whatever a new Turma starts with.
                        novaTurma.Alunos = AlunoTurmaService.GetAlunosTurmaAlunos(novaTurma.ExternalID, novaTurma.Alunos);
                        break;
                    case Application.profissional:
                        novaTurma.Alunos = AlunoTurmaService.GetAlunosTurmaProfissional(novaTurma.ExternalID, novaTurma.Alunos);
                        break;
                    case Application.recorrente:
                        novaTurma.Alunos = AlunoTurmaService.GetAlunosTurmaRecorrente(novaTurma.ExternalID, novaTurma.Alunos);
                        break;
                    case Application.efa:
                        novaTurma.Alunos = AlunoTurmaService.GetAlunosTurmaEFA(novaTurma.ExternalID, novaTurma.Alunos);
                        break;
                }
                // An App with no case above is still saved, with its Alunos unchanged.
                TurmaService.Save(novaTurma);
            }
        }
    }
}
