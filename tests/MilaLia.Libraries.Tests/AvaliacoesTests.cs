/*
 * Covers the assessment data helpers: Filtro's where clause and parameters, and
 * Tabela<Avaliacao>'s mapping of a record to SQL parameters and back from a DataRow. It also
 * covers the values Avaliacao derives from its Disciplina and Aluno.
 */
using System;
using System.Data;
using System.Linq;
using MilaLia.Avaliacoes;
using MilaLia.Avaliacoes.V3;
using MilaLia.Core.Shared;
using Xunit;

namespace MilaLia.Libraries.Tests
{
    public class AvaliacoesTests
    {
        [Fact]
        public void Filtro_NullDoesNotFilter_EmptyListMatchesNothing_ValuesAreParameters()
        {
            // A null value or null list drops its condition. The repeated 1 appears only once in
            // the in list, and parameters are numbered in the order they are added.
            var filtro = new Filtro().Igual("Turma", "12").Igual("Ano", null).Em("Momento", new[] { "1", "2", "1" }).Em<string>("Aluno", null);
            Assert.Equal(" where Turma = @f0 and Momento in (@f1, @f2)", filtro.Where);
            Assert.Equal(new object[] { "12", "1", "2" }, filtro.Parametros.Select(p => p.Value));

            // An empty list is not dropped: it gives a clause that matches no row.
            Assert.Equal(" where 1 = 0", new Filtro().Em("Actividade", new string[0]).Where);
            Assert.Equal("", new Filtro().Igual("Turma", null).Where);
        }

        [Fact]
        public void Tabela_ARecordReadsBackFromTheValuesItSaves()
        {
            var avaliacao = new Avaliacao
            {
                Id = 7, AnoLectivo = 2024, Turma = "12", Aluno = "301", Disciplina = "{\"idDisciplina\":5}", Momento = "2",
                Actividade = "Avaliacao", NotaValor = "14", NotaPositiva = true, MinimoBase100 = 70, MaximoBase100 = 74.5,
                AplicacaoOrigem = AppItem.MySchool, Rubrica = 3,
            };
            var valores = Tabela<Avaliacao>.Valores(avaliacao);
            // Id is not among the saved values. The enum is saved as its int and an unset DateTime
            // as DBNull.
            Assert.DoesNotContain(valores, p => p.ParameterName == "@Id");
            Assert.Equal((int)AppItem.MySchool, valores.Single(p => p.ParameterName == "@AplicacaoOrigem").Value);
            Assert.Equal(DBNull.Value, valores.Single(p => p.ParameterName == "@Data").Value);

            var table = new DataTable();
            table.Columns.Add("Id", typeof(int));
            // Builds a row as a query would return it: an Id of 7 first, then one column per saved
            // parameter, named without the @ sign. Columns holding DBNull are typed as string.
            foreach (var p in valores) table.Columns.Add(p.ParameterName.TrimStart('@'), p.Value == DBNull.Value ? typeof(string) : p.Value.GetType());
            table.Rows.Add(new object[] { 7 }.Concat(valores.Select(p => p.Value)).ToArray());

            var lida = Tabela<Avaliacao>.Ler(table.Rows[0]);
            Assert.Equal(7, lida.Id);
            Assert.Equal(AppItem.MySchool, lida.AplicacaoOrigem);
            Assert.Equal(74.5, lida.MaximoBase100);
            Assert.True(lida.NotaPositiva);
            Assert.Equal(3, lida.Rubrica);
            // DBNull read back gives null for a string and the default value for a DateTime.
            Assert.Null(lida.NotaDescricao);
            Assert.Equal(default(DateTime), lida.Data);
        }

        [Fact]
        public void Tabela_AMissingOrNullColumnLeavesTheDefault()
        {
            var table = new DataTable();
            table.Columns.Add("Id", typeof(int));
            table.Columns.Add("Rubrica", typeof(int));
            table.Rows.Add(4, DBNull.Value);
            var lida = Tabela<Avaliacao>.Ler(table.Rows[0]);
            Assert.Equal(4, lida.Id);
            // The null Rubrica keeps the record's default of 1, and the absent AplicacaoOrigem
            // column keeps AppItem.none.
            Assert.Equal(1, lida.Rubrica);
            Assert.Equal(AppItem.none, lida.AplicacaoOrigem);
        }

        /// <summary>
        /// Grupo reads IdGrupo and Tipo reads idTipo from the JSON object. A missing key, a bare
        /// number, broken JSON or null all give 0.
        /// </summary>
        [Theory]
        [InlineData("{\"idDisciplina\":5,\"IdGrupo\":2,\"idTipo\":1}", 2, 1)]
        [InlineData("{\"idDisciplina\":5}", 0, 0)]
        [InlineData("5", 0, 0)]
        [InlineData("{não é json", 0, 0)]
        [InlineData(null, 0, 0)]
        public void GrupoETipo_ComeFromTheDisciplinaObject(string disciplina, int grupo, int tipo)
        {
            var avaliacao = new Avaliacao { Disciplina = disciplina };
            Assert.Equal(grupo, avaliacao.Grupo);
            Assert.Equal(tipo, avaliacao.Tipo);
        }

        [Fact]
        public void IsForStudentAndRubric_MatchesTheStudentAndTheCriterion()
        {
            var avaliacao = new Avaliacao { Aluno = "301" };
            // Rubrica is left at its default of 1, so only criterion 1 matches.
            Assert.True(avaliacao.IsForStudentAndRubric(301, 1));
            Assert.False(avaliacao.IsForStudentAndRubric(301, 2));
            Assert.False(avaliacao.IsForStudentAndRubric(302, 1));
        }
    }
}
