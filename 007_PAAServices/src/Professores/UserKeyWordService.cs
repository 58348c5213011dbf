/*
 * Keeps one keyword string per teacher-user for each AnoLetivo and reads those strings back. Sinc
 * first deletes the year's KeyWordUtilizador rows. It then merges class, teacher and subject rows
 * from up to three DAL sources, chosen by the tem* flags, into one DataTable. Only professors with
 * a record and a linked user are kept, and each gets one semicolon-joined keyword row. The
 * GetUserKeyWords overloads read stored rows, either as a user-to-keywords map or for one user.
 * Each step opens its own connection, and no transaction spans them.
 */
using InovarDal;
using DALENSINOBASICO = InovarDal.DALENSINOBASICO;
using DALIDENT = InovarDal.DALIDENT;
using MilaLia.Core.Extensions.Collections;
using MilaLia.Core.Extensions.Data;
using PAAServices.Anos;
using static PAAServices.Data.Connection;
using PAAServices.Data.Models;
using ServiceStack.OrmLite;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace PAAServices.Professores
{
    public class UserKeyWordService
    {
        /// <summary>
        /// Scratch holder that Sinc fills for one professor before flattening it into a single
        /// keyword string; it is never stored itself.
        /// </summary>
        public class Professor
        {
            public int idProfessor { get; set; }
            public int idUtilizador { get; set; }
            public List<string> turmas { get; set; }
            public List<string> disciplinas { get; set; }
            public List<string> tipologia { get; set; }
            public string grupo { get; set; }
        }
        /// <summary>
        /// Returns keywords for every user in the year. When a user has several rows, the one the
        /// query returns last wins. A year with no rows gives an empty map rather than null.
        /// </summary>
        public static Dictionary<int, string> GetUserKeyWords(int anoLetivo)
        {
            using (var db = DBFactory.OpenDbConnection())
            {
                var keys = db.Select<KeyWordUtilizador>(x => x.AnoLetivo == anoLetivo);
                if (!keys.Any())
                    return new Dictionary<int, string>();

                else
                    return keys.GroupBy(x => x.IDUtilizador).ToDictionary(x => x.Key, f => f.Last().KeyWords);
            }
        }

        /// <summary>
        /// Returns the text of the last matching row, or an empty string when the user has no row
        /// for that year.
        /// </summary>
        public static string GetUserKeyWords(int anoLetivo, int idUtilizador)
        {
            using (var db = DBFactory.OpenDbConnection())
            {
                var keys = db.Select<KeyWordUtilizador>(x => x.AnoLetivo == anoLetivo && x.IDUtilizador == idUtilizador);
                if (!keys.Any())
                    return "";

                else
                    return keys.Last().KeyWords;
            }
        }

        /// <summary>
        /// Rebuilds the year's keywords from scratch. If every flag is false, nothing is merged and
        /// the method stops right after the delete.
        /// </summary>
        public static void Sinc(int anoLetivo, bool temAlunos, bool temProfissional, bool temRecorrente, bool temEfa)
        {
            using (var db = DBFactory.OpenDbConnection())
            {
                // The delete runs first, on its own connection. Any early return below therefore
                // leaves the year with no keyword rows at all.
                db.Delete<KeyWordUtilizador>(x => x.AnoLetivo == anoLetivo);
            }

            // Each source yields distinct rows of year-level id, class designation,
            // director-teacher id, teacher id, subject full name and a literal Tipo tag (REG, PRO
            // or REC). Later code uses the tag to pick the teaching-type label, and Merge appends
            // each source's rows into this one table.
            DataTable profs = new DataTable();
            if (temAlunos)
                profs.Merge(DALENSINOBASICO.DB.Select("DISTINCT " + DALENSINOBASICO.Turma.Columns.Fk_Ano, DALENSINOBASICO.Turma.Columns.Designacao, DALENSINOBASICO.Turma.Columns.Fk_ProfessorDirectorTurma, DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor, DALENSINOBASICO.Disciplina.Columns.NomeExtenso, "'REG' AS Tipo")
                    .From(DALENSINOBASICO.Turma.Schema)
                    .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn)
                    .InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn)
                    .InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn)
                    .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn)
                    .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn)
                    .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet().Tables[0]);

            // The professional source reaches the subject through an extra DistribuicaoCurricular
            // join that the other two sources do not use.
            if (temProfissional)
                profs.Merge(BriteRix.DAL.DB.Select("DISTINCT " + BriteRix.DAL.Turma.Columns.Fk_Ano, BriteRix.DAL.Turma.Columns.Designacao, BriteRix.DAL.Turma.Columns.Fk_ProfessorDirectorTurma, BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor, BriteRix.DAL.Disciplina.Columns.NomeExtenso, "'PRO' AS Tipo")
                    .From(BriteRix.DAL.Turma.Schema)
                    .InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn)
                    .InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn)
                    .InnerJoin(BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn)
                    .InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn)
                    .InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn)
                    .InnerJoin(BriteRix.DAL.Disciplina.Pk_DisciplinaColumn, BriteRix.DAL.MatrizCurricular.Fk_DisciplinaColumn)
                    .Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet().Tables[0]);

            if (temRecorrente)
                profs.Merge(InovarRecorrenteDAL.DAL.DB.Select("DISTINCT " + InovarRecorrenteDAL.DAL.Turma.Columns.Fk_Ano, InovarRecorrenteDAL.DAL.Turma.Columns.Designacao, InovarRecorrenteDAL.DAL.Turma.Columns.Fk_ProfessorDirectorTurma, InovarRecorrenteDAL.DAL.ProfessorTurno.Columns.Fk_Professor, InovarRecorrenteDAL.DAL.Disciplina.Columns.NomeExtenso, "'REC' AS Tipo")
                    .From(InovarRecorrenteDAL.DAL.Turma.Schema)
                    .InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn, InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn)
                    .InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn)
                    .InnerJoin(InovarRecorrenteDAL.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn)
                    .InnerJoin(InovarRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_MatrizCurricularColumn)
                    .InnerJoin(InovarRecorrenteDAL.DAL.Disciplina.Pk_DisciplinaColumn, InovarRecorrenteDAL.DAL.MatrizCurricular.Fk_DisciplinaColumn)
                    .Where(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet().Tables[0]);

            // No row came from any chosen source, so there is nothing to insert.
            if (profs.Rows.Count == 0)
                return;

            // Teacher ids are read under the basic-education column name. The same name is used
            // later to filter rows from every source.
            var profLst = MilaLia.Core.Extensions.Data.DataTables.Distinct(profs, DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor);

            // These are loaded only to check that each id matches an existing professor record.
            var professores = new DALIDENT.ProfessorCollection().Where(DALIDENT.Professor.Columns.Pk_Professor, SubSonic.Comparison.In, profLst).Load().ToList();

            // ToDictionary throws if one professor has more than one user link.
            Dictionary<int, int> professorUtilizador =
                (from n in new DALIDENT.LigacaoUtilizadorProfessorCollection().Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor, SubSonic.Comparison.In, profLst).Load().ToList()
                 select n).ToDictionary(x => x.Fk_Professor, f => f.Fk_Utilizador);

            // Maps a year-level id to its short name for the class label.
            var keywords = Level.All.ToDictionary(k => k.ID, v => v.NomeReduzido);

            List<KeyWordUtilizador> insert = new List<KeyWordUtilizador>();

            foreach (var prof in profLst)
            {
                // A DataTable.Select filter such as "<column> = 42" picks every merged row for
                // this teacher, whatever source it came from.
                var profData = profs.Select(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor + " = " + prof);
                // A teacher without a professor record, or without a linked user (Try falls back
                // to 0), gets no keyword row.
                if (professores.Find(x => x.Pk_Professor == prof) != null)
                {
                    var userId = professorUtilizador.Try(prof, 0);
                    if (userId != 0)
                    {
                        Professor profObj = new Professor();
                        profObj.turmas = new List<string>();
                        profObj.disciplinas = new List<string>();
                        profObj.tipologia = new List<string>();
                        profObj.idProfessor = prof;
                        profObj.idUtilizador = userId;
                        foreach (DataRow row in profData)
                        {
                            // A missing director id defaults to 0, so it can't match a real
                            // teacher id.
                            int IdProfessorDT = row.Try(DALENSINOBASICO.Turma.Columns.Fk_ProfessorDirectorTurma, 0);
                            // Example: level 7 with short name "7º" and designation "A" gives "7º
                            // A". If this teacher is the class director, the label becomes "DT -
                            // 7º A".
                            string txtTurma = keywords.Try(row.Try(DALENSINOBASICO.Turma.Columns.Fk_Ano, 0)) + " " + row.Try(DALENSINOBASICO.Turma.Columns.Designacao);

                            if (IdProfessorDT == prof)
                                txtTurma = "DT - " + txtTurma;

                            profObj.turmas.Add(txtTurma);

                            string disciplinaTexto = row.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso);
                            // Empty subject names are skipped.
                            if (disciplinaTexto != "")
                                profObj.disciplinas.Add(disciplinaTexto);

                            var txtTipoEnsino = row.Try("Tipo");
                            // Any tag other than the three known ones adds no label.
                            switch (txtTipoEnsino)
                            {
                                case "REG":
                                    profObj.tipologia.Add("Ensino Regular");
                                    break;
                                case "PRO":
                                    profObj.tipologia.Add("Ensino Profissional");
                                    break;
                                case "REC":
                                    profObj.tipologia.Add("Ensino Recorrente");
                                    break;
                            }
                        }
                        KeyWordUtilizador kw = new KeyWordUtilizador();
                        kw.IDUtilizador = profObj.idUtilizador;

                        // Order in the final string is classes, then subjects, then teaching
                        // types, then grupo.
                        profObj.turmas.AddRange(profObj.disciplinas);
                        profObj.turmas.AddRange(profObj.tipologia);
                        profObj.turmas.Add(profObj.grupo);
                        kw.AnoLetivo = anoLetivo;
                        // Distinct drops repeats, so a subject taught to three classes, or "Ensino
                        // Regular" added once per row, appears only once.
                        kw.KeyWords = string.Join("; ", profObj.turmas.Distinct());
                        // The audit fields mark the row as created and modified by this sync.
                        kw.CreatedOn = DateTime.Now;
                        kw.CreatedBy = "Sinc";
                        kw.ModifiedOn = DateTime.Now;
                        kw.ModifiedBy = "Sinc";

                        insert.Add(kw);
                    }
                }
            }

            // All rows are written in one SaveAll call once every teacher has been processed.
            using (var db = DBFactory.OpenDbConnection())
            {
                db.SaveAll<KeyWordUtilizador>(insert);
            }
        }
    }
}
