/*
 * Feeds ApagarOfertasProfessorRepetidas.Repetidas a table of teacher assignments. It checks which
 * rows come back as repeats and which row each one names as the one kept.
 */
using System;
using System.Data;
using System.Linq;
using MilaLia.Auxilio;
using Xunit;

namespace MilaLia.Libraries.Tests
{
    public class AuxilioTests
    {
        /// <summary>
        /// Each row's values follow the six columns in order, with DBNull for an empty cell.
        /// </summary>
        private static DataTable Atribuicoes(params object[][] linhas)
        {
            var table = new DataTable();
            table.Columns.Add("PK_OfertaProfessor", typeof(int));
            table.Columns.Add("FK_OfertaTurno", typeof(int));
            table.Columns.Add("FK_Professor", typeof(int));
            table.Columns.Add("Inicio", typeof(DateTime));
            table.Columns.Add("Fim", typeof(DateTime));
            table.Columns.Add("Activo", typeof(bool));
            foreach (var linha in linhas) table.Rows.Add(linha);
            return table;
        }

        [Fact]
        public void Repetidas_SameShiftTeacherAndDates_KeepTheActiveThenTheOldest()
        {
            var setembro = new DateTime(2024, 9, 1);
            var repetidas = ApagarOfertasProfessorRepetidas.Repetidas(Atribuicoes(
                new object[] { 10, 1, 7, setembro, DBNull.Value, false },
                new object[] { 11, 1, 7, setembro, DBNull.Value, true },
                new object[] { 12, 1, 7, setembro, DBNull.Value, true },
                new object[] { 13, 1, 7, setembro, new DateTime(2024, 12, 20), true },
                new object[] { 14, 1, 8, setembro, DBNull.Value, true },
                new object[] { 20, 2, 9, DBNull.Value, DBNull.Value, DBNull.Value },
                new object[] { 21, 2, 9, DBNull.Value, DBNull.Value, DBNull.Value }));

            // Rows 10, 11 and 12 share shift, teacher, start and open end. The active 11 and 12
            // win over 10, and 11, the lower key, is kept. Row 13 differs in its end and 14 in its
            // teacher. Row 21 repeats 20 with all nulls, so 20 is kept.
            Assert.Equal(new[] { (10, 11), (12, 11), (21, 20) }, repetidas.Select(r => (r.PkOfertaProfessor, r.PkOfertaProfessorMantida)));
            Assert.Null(repetidas.Last().Inicio);
        }
    }
}
