/*
 * Reconciles a class's in-memory student list against enrolment data in the database, and defines
 * the Turma model that holds such a list. Each GetAlunosTurma method loads one turma's enrolment
 * rows from its own data source and collects the distinct student ids. It loads those students'
 * identity records in one IN query, then adds or removes AlunoNaTurma entries in the list the
 * caller passed in. The methods differ only in where the rows come from and which situation codes
 * count as enrolled. The caller's list is changed in place and that same instance is returned.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using InovarDal.DALENSINOBASICO;
using InovarDal.DALIDENT;
using MilaLia.Core;
using MilaLia.Core.Extensions.Collections;
using MilaLia.Core.Extensions.Data;
using MilaLia.Core.Shared;

namespace PAAServices.Turmas
{
    public class AlunoTurmaService
    {
        /// <summary>
        /// Runs a parameterised query inside a session scope, so the process number is sent as a
        /// value rather than spliced into the SQL text; FirstCell receives an empty string as its
        /// fallback.
        /// </summary>
        public static string GetNomeAluno(string processo)
        {
            using (DB.GetSession())
            {
                var parameter = new System.Data.SqlClient.SqlParameter("@processo", processo);

                return SQL.Q(BdItem.MilaLia, "SELECT NOME FROM I_IdentAluno WHERE NumeroProcesso = @processo", parameter).FirstCell("");
            }
        }

        /// <summary>
        /// Reads enrolment lines reached through Matricula, LinhaMatricula, OfertaTurno and
        /// OfertaCurricular for the turma, giving one row per student and line situation. A student
        /// counts as enrolled here only if at least one of their lines has situation 1.
        /// </summary>
        public static List<AlunoNaTurma> GetAlunosTurmaProfissional(int idTurma, List<AlunoNaTurma> alunoJaNaTurma)
        {
            var alunosMatriculados = BriteRix.DAL.DB.Select("DISTINCT " + BriteRix.DAL.Matricula.Columns.Fk_Aluno, BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).From(BriteRix.DAL.Matricula.Schema)
                .InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn, BriteRix.DAL.Matricula.Pk_MatriculaColumn)
                .InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn)
                .InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn)
                .Where(BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma)
                .ExecuteDataSet().Tables[0];
            // Student ids that drive the loop; each id is visited once even when the student has
            // several lines.
            var alunos = alunosMatriculados.Distinct(BriteRix.DAL.Matricula.Columns.Fk_Aluno);

            // With no rows the list is returned untouched, so entries already in it are not
            // removed when the turma has no enrolments at all.
            if (alunos.Count() == 0)
            {
                return alunoJaNaTurma;
            }

            // One IN query fetches identity data for every id, so the loop below needs no
            // per-student round trip.
            var alunosDaTurma = new IdentAlunoCollection().Where(IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, alunos).Load().GetList();

            foreach (var idAluno in alunos)
            {
                var al = alunoJaNaTurma.Find(x => x.ExternalID == idAluno);

                // DataTable.Select filters the already-loaded rows down to this student; the
                // situations of those rows are then checked for 1.
                var isAlunoMatriculado = alunosMatriculados.Select(InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno + " = " + idAluno)
                                                           .Distinct(InovarRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula)
                                                           .Contains(1);

                var aluno = alunosDaTurma.Find(x => x.Pk_IdentAluno == idAluno);

                // Four cases: in the list and enrolled, keep; absent and not enrolled, ignore; in
                // the list but not enrolled, remove; absent but enrolled, add from the identity
                // record. Example: the list holds student 5, and the rows give 5 with situation 2
                // and 9 with situation 1, so 5 is removed and 9 added. Students in the list who
                // have no row for this turma are never visited and stay.
                if (al != null && isAlunoMatriculado)
                {
                    continue;
                }
                else if (al == null && !isAlunoMatriculado)
                {
                    continue;
                }
                else if (al != null && !isAlunoMatriculado)
                {
                    alunoJaNaTurma.Remove(al);
                }
                else if (al == null && isAlunoMatriculado)
                {
                    // Builds the entry from the identity record, converting NumeroProcesso to a
                    // string for Processo.
                    alunoJaNaTurma.Add(new AlunoNaTurma
                    {
                        ExternalID = aluno.Pk_IdentAluno,
                        Processo = Convert.ToString(aluno.NumeroProcesso),
                        Nome = aluno.Nome
                    });
                }
            }

            return alunoJaNaTurma;
        }

        /// <summary>
        /// Loads Matricula records filtered directly by Fk_Turma, with no joins; a student counts
        /// as enrolled if any of their records has situation 1, 8 or 6.
        /// </summary>
        public static List<AlunoNaTurma> GetAlunosTurmaAlunos(int idTurma, List<AlunoNaTurma> alunoJaNaTurma)
        {
            var alunosMatriculados = new MatriculaCollection().Where(Matricula.Columns.Fk_Turma, idTurma).Load();

            var alunos = alunosMatriculados.Distinct(Matricula.Columns.Fk_Aluno);

            if (alunos.Count() == 0)
            {
                return alunoJaNaTurma;
            }

            var alunosDaTurma = new IdentAlunoCollection().Where(IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, alunos).Load().GetList();

            // Iterates enrolment records, not distinct students, so a student with two records is
            // handled twice. Each pass checks all of that student's records, so the outcome does
            // not depend on the row order of the load.
            foreach (var mAluno in alunosMatriculados)
            {
                var al = alunoJaNaTurma.Find(x => x.ExternalID == mAluno.Fk_Aluno);

                var isAlunoMatriculado = alunosMatriculados.Any(m => m.Fk_Aluno == mAluno.Fk_Aluno && m.Fk_SituacaoDaMatricula.IsIn(1, 8, 6));
                                                           
                var aluno = alunosDaTurma.Find(x => x.Pk_IdentAluno == mAluno.Fk_Aluno);

                if (al != null && isAlunoMatriculado)
                {
                    continue;
                }
                else if (al == null && !isAlunoMatriculado)
                {
                    continue;
                }
                else if (al != null && !isAlunoMatriculado)
                {
                    alunoJaNaTurma.Remove(al);
                }
                else if (al == null && isAlunoMatriculado)
                {
                    alunoJaNaTurma.Add(new AlunoNaTurma
                    {
                        ExternalID = aluno.Pk_IdentAluno,
                        Processo = Convert.ToString(aluno.NumeroProcesso),
                        Nome = aluno.Nome
                    });
                }
            }

            return alunoJaNaTurma;
        }

        /// <summary>
        /// Same join shape as the professional path, but the select has no DISTINCT, so a student
        /// can yield repeated rows; the per-id loop still visits each student once. Enrolled here
        /// means any line in situation 6 or 7.
        /// </summary>
        public static List<AlunoNaTurma> GetAlunosTurmaRecorrente(int idTurma, List<AlunoNaTurma> alunoJaNaTurma)
        {
            var alunosMatriculados = BriteRix.DAL.DB.Select(InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno, InovarRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).From(InovarRecorrenteDAL.DAL.Matricula.Schema)
                .InnerJoin(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn, BriteRix.DAL.Matricula.Pk_MatriculaColumn)
                .InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn)
                .InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn)
                .Where(InovarRecorrenteDAL.DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma)
                .ExecuteDataSet().Tables[0];
            var alunos = alunosMatriculados.Distinct(InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno);

            if (alunos.Count() == 0)
            {
                return alunoJaNaTurma;
            }

            var alunosDaTurma = new IdentAlunoCollection().Where(IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, alunos).Load().GetList();

            foreach (var idAluno in alunos)
            {
                var al = alunoJaNaTurma.Find(x => x.ExternalID == idAluno);

                // Gathers the distinct situations of this student's lines once, so both codes are
                // checked against the same set.
                var todosEstadosAluno = alunosMatriculados.Select(InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno + " = " + idAluno)
                                                          .Distinct(InovarRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula);

                var isAlunoMatriculado = todosEstadosAluno.Contains(6) || todosEstadosAluno.Contains(7);

                var aluno = alunosDaTurma.Find(x => x.Pk_IdentAluno == idAluno);

                if (al != null && isAlunoMatriculado)
                {
                    continue;
                }
                else if (al == null && !isAlunoMatriculado)
                {
                    continue;
                }
                else if (al != null && !isAlunoMatriculado)
                {
                    alunoJaNaTurma.Remove(al);
                }
                else if (al == null && isAlunoMatriculado)
                {
                    alunoJaNaTurma.Add(new AlunoNaTurma
                    {
                        ExternalID = aluno.Pk_IdentAluno,
                        Processo = Convert.ToString(aluno.NumeroProcesso),
                        Nome = aluno.Nome
                    });
                }
            }

            return alunoJaNaTurma;
        }

        /// <summary>
        /// Uses the adult-education Matricula collection and its Fk_Situacao column; enrolled means
        /// any record in situation 1, 8 or 6.
        /// </summary>
        public static List<AlunoNaTurma> GetAlunosTurmaEFA(int idTurma, List<AlunoNaTurma> alunoJaNaTurma)
        {
            var alunosMatriculados = new InovarDal.DALEducacaoFormacaoAdultos.MatriculaCollection().Where(InovarDal.DALEducacaoFormacaoAdultos.Matricula.Columns.Fk_Turma, idTurma).Load();

            var alunos = alunosMatriculados.Distinct(Matricula.Columns.Fk_Aluno);

            if (alunos.Count() == 0)
            {
                return alunoJaNaTurma;
            }

            var alunosDaTurma = new IdentAlunoCollection().Where(IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, alunos).Load().GetList();

            // Visits each record rather than each student. When a student has two records, the
            // first pass may add them and the second then finds the entry and keeps it, so no
            // duplicate appears.
            foreach (var mAluno in alunosMatriculados)
            {
                var al = alunoJaNaTurma.Find(x => x.ExternalID == mAluno.Fk_Aluno);

                var isAlunoMatriculado = alunosMatriculados.Any(m => m.Fk_Aluno == mAluno.Fk_Aluno && m.Fk_Situacao.IsIn(1, 8, 6));

                var aluno = alunosDaTurma.Find(x => x.Pk_IdentAluno == mAluno.Fk_Aluno);

                if (al != null && isAlunoMatriculado)
                {
                    continue;
                }
                else if (al == null && !isAlunoMatriculado)
                {
                    continue;
                }
                else if (al != null && !isAlunoMatriculado)
                {
                    alunoJaNaTurma.Remove(al);
                }
                else if (al == null && isAlunoMatriculado)
                {
                    alunoJaNaTurma.Add(new AlunoNaTurma
                    {
                        ExternalID = aluno.Pk_IdentAluno,
                        Processo = Convert.ToString(aluno.NumeroProcesso),
                        Nome = aluno.Nome
                    });
                }
            }

            return alunoJaNaTurma;
        }
    }

    /// <summary>
    /// Class model holding its school year, level, application, school and the AlunoNaTurma list
    /// that the service methods reconcile.
    /// </summary>
    public class Turma
    {
        public int Id { get; set; }
        public string Nome { get; set; }
        public int AnoLetivo { get; set; }
        public PAAServices.Anos.Level Ano { get; set; }
        public Application App { get; set; }
        public int ExternalID { get; set; }
        public List<AlunoNaTurma> Alunos { get; set; }

        public Escolas.Escola Escola { get; set; }
        public int IdUtilizadorDT { get; set; }

        /// <summary>
        /// Starts Alunos as an empty list, so it is never null on a fresh instance and can be
        /// handed straight to the GetAlunosTurma methods.
        /// </summary>
        public Turma()
        {
            Alunos = new List<AlunoNaTurma>();
        }
        
        /// <summary>
        /// A zero Id is what marks the instance as new; any other value, including a negative one,
        /// counts as existing.
        /// </summary>
        public bool IsNew()
        {
            return Id == 0;
        }
    }
}
