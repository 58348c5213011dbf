using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Web.Script.Serialization;
using MilaLia.Core;
using MilaLia.Core.Extensions.Data;

[assembly: InternalsVisibleTo("MilaLia.Libraries.Tests")]

namespace MilaLia.Auxilio
{
    /// <summary>A teacher assignment (M_OfertaProfessor row) that repeats another, and the one kept in its place.</summary>
    public class OfertaProfessorRepetida
    {
        public int PkOfertaProfessor { get; set; }
        public int PkOfertaProfessorMantida { get; set; }
        public int FkOfertaTurno { get; set; }
        public int FkProfessor { get; set; }
        public DateTime? Inicio { get; set; }
        public DateTime? Fim { get; set; }
    }

    /// <summary>
    /// Finds and removes the repeated teacher assignments of a school year in the basic-education
    /// database: rows of M_OfertaProfessor with the same shift offer, teacher, start and end. Of
    /// each set the active one is kept (the oldest among several); the references to the others
    /// (a substitute's FK_OfertaProfessorSubstituido, a joint-lesson group's FK_OfertaProfessor) are
    /// moved to it before they are deleted.
    /// </summary>
    public class ApagarOfertasProfessorRepetidas
    {
        private const string Atribuicoes =
            "select op.PK_OfertaProfessor, op.FK_OfertaTurno, op.FK_Professor, op.Inicio, op.Fim, op.Activo from M_OfertaProfessor op " +
            "inner join M_OfertaTurno ot on ot.PK_OfertaTurno = op.FK_OfertaTurno " +
            "inner join M_OfertaCurricular oc on oc.PK_OfertaCurricular = ot.FK_OfertaCurricular " +
            "inner join M_Turma t on t.PK_Turma = oc.FK_Turma where t.AnoLectivo = @anoLectivo";

        private const string Correccao =
            "set xact_abort on; begin tran; " +
            "update M_OfertaProfessor set FK_OfertaProfessorSubstituido = @mantida where FK_OfertaProfessorSubstituido = @repetida; " +
            "update P_GrupoAulasConjuntas set FK_OfertaProfessor = @mantida where FK_OfertaProfessor = @repetida; " +
            "delete from M_OfertaProfessor where PK_OfertaProfessor = @repetida; commit";

        private readonly string connectionString;

        public ApagarOfertasProfessorRepetidas(string connectionString)
        {
            this.connectionString = connectionString;
        }

        public List<OfertaProfessorRepetida> ListarRetistosRepetidos(int anoLectivo)
        {
            return Repetidas(SQL.Q(connectionString, Atribuicoes, SQL.Parameter("anoLectivo", anoLectivo)));
        }

        /// <summary>The repeated assignments of the year as JSON, e.g. for the log written before the correction.</summary>
        public string GetToJson(int anoLectivo)
        {
            return new JavaScriptSerializer().Serialize(ListarRetistosRepetidos(anoLectivo));
        }

        public void GravaCorreccao(int anoLectivo)
        {
            foreach (var repetida in ListarRetistosRepetidos(anoLectivo))
                SQL.X(connectionString, Correccao, SQL.Parameter("mantida", repetida.PkOfertaProfessorMantida), SQL.Parameter("repetida", repetida.PkOfertaProfessor));
        }

        /// <summary>The rows that repeat another, each with the row kept in its place.</summary>
        internal static List<OfertaProfessorRepetida> Repetidas(DataTable atribuicoes)
        {
            return atribuicoes.Rows.Cast<DataRow>()
                .GroupBy(r => new
                {
                    Turno = r.Try("FK_OfertaTurno", 0),
                    Professor = r.Try("FK_Professor", 0),
                    Inicio = Data(r, "Inicio"),
                    Fim = Data(r, "Fim"),
                })
                .SelectMany(g =>
                {
                    var ordenadas = g.OrderByDescending(r => r.Try("Activo", false)).ThenBy(r => r.Try("PK_OfertaProfessor", 0)).ToList();
                    var mantida = ordenadas[0].Try("PK_OfertaProfessor", 0);
                    return ordenadas.Skip(1).Select(r => new OfertaProfessorRepetida
                    {
                        PkOfertaProfessor = r.Try("PK_OfertaProfessor", 0),
                        PkOfertaProfessorMantida = mantida,
                        FkOfertaTurno = g.Key.Turno,
                        FkProfessor = g.Key.Professor,
                        Inicio = g.Key.Inicio,
                        Fim = g.Key.Fim,
                    });
                })
                .OrderBy(r => r.PkOfertaProfessor)
                .ToList();
        }

        private static DateTime? Data(DataRow row, string coluna)
        {
            return row.IsNull(coluna) ? (DateTime?)null : Convert.ToDateTime(row[coluna]);
        }
    }
}
