/*
 * Tests the collection extensions in MilaLia.Core.Extensions.Collections: membership checks, CSV
 * joining, distinct values and dictionaries keyed by a named member or a selector, DataTable
 * conversion, deep cloning of lists, and small list and dictionary helpers. The Alunos fixture has
 * a repeated key and a null key, so most asserts show which item wins and where nulls go.
 */
using System.Collections.Generic;
using System.Linq;
using MilaLia.Core.Extensions.Collections;
using Xunit;

namespace MilaLia.Core.Tests
{
    public class CollectionTests
    {
        [Fact]
        public void IsIn_TakesValuesOrAList()
        {
            Assert.True(3.IsIn(1, 2, 3));
            Assert.False(4.IsIn(1, 2, 3));
            Assert.True("b".IsIn(new List<string> { "a", "b" }));
            // A null list gives false instead of throwing.
            Assert.False("b".IsIn((List<string>)null));
            int? none = null;
            // A null value is never in the list.
            Assert.False(none.IsIn(1, 2));
            Assert.True(Lists.IsIn(5, 6, 5));
        }

        [Fact]
        public void ToCsv_JoinsWithCommas()
        {
            Assert.Equal("1,2,3", new List<int> { 1, 2, 3 }.ToCsv());
            Assert.Equal("", new int[0].ToCsv());
            // A null list gives an empty string, like an empty one.
            Assert.Equal("", ((List<int>)null).ToCsv());
        }

        public class Aluno
        {
            public int? Pk_Aluno { get; set; }
            public string Nome { get; set; }
            public List<int> Notas { get; set; } = new List<int>();
        }

        /// <summary>
        /// Key 2 appears twice and one item has a null key, to exercise duplicates and nulls.
        /// </summary>
        private static List<Aluno> Alunos()
        {
            return new List<Aluno>
            {
                new Aluno { Pk_Aluno = 2, Nome = "Ana" }, new Aluno { Pk_Aluno = null, Nome = "?" },
                new Aluno { Pk_Aluno = 1, Nome = "Rui" }, new Aluno { Pk_Aluno = 2, Nome = "Ana B" }
            };
        }

        [Fact]
        public void Distinct_ByMemberNameOrSelector()
        {
            Assert.Equal(new[] { 2, 1 }, Alunos().Distinct("pk_aluno"));       // any case; nulls left out
            // Without nulls or repeats among the names, every name comes back in its original
            // order.
            Assert.Equal(new[] { "Ana", "?", "Rui", "Ana B" }, Alunos().Distinct<Aluno, string>("Nome"));
            // The selector form keeps the null key in first-seen order.
            Assert.Equal(new int?[] { 2, null, 1 }, Lists.Distinct(Alunos(), a => a.Pk_Aluno).ToList());
        }

        [Fact]
        public void ToDictionary_ByMemberKeepsTheLastItem()
        {
            var d = Alunos().ToDictionary("Pk_Aluno");
            // The null key is stored as 0, and keys keep the order in which they first appear.
            Assert.Equal(new[] { 2, 0, 1 }, d.Keys);
            // The later item with key 2 replaced "Ana".
            Assert.Equal("Ana B", d[2].Nome);
            var byName = Alunos().ToDictionaryKeepLast(a => a.Nome.Substring(0, 1), a => a.Pk_Aluno);
            // "Ana" and "Ana B" share the key "A", and the last one's value wins; both are 2 here.
            Assert.Equal(2, byName["A"]);
            // A collection that names its item type (VB: coll.ToDictionary(Of Aluno)("Pk_Aluno")).
            Assert.Equal(d.Keys, ((System.Collections.IEnumerable)Alunos()).ToDictionary<Aluno>("Pk_Aluno").Keys);
        }

        [Fact]
        public void ToDataTable_HasAColumnPerProperty()
        {
            var dt = Alunos().ToDataTable();
            // The int? property gives an int column, with nulls stored as DBNull.
            Assert.Equal(typeof(int), dt.Columns["Pk_Aluno"].DataType);
            Assert.Equal(4, dt.Rows.Count);
            Assert.True(dt.Rows[1].IsNull("Pk_Aluno"));
        }

        [Fact]
        public void ListHelpers()
        {
            var list = Alunos();
            var copy = list.Clone();
            copy[0].Notas.Add(20);
            Assert.Empty(list[0].Notas);                                        // a deep copy
            // Counts the items matching the predicate; two items have key 2.
            Assert.Equal(2, list.CountW(a => a.Pk_Aluno == 2));
            Assert.True(list.HasItems());
            Assert.False(new List<int>().HasItems());
            Assert.False(((IEnumerable<int>)null).HasItems());

            var ids = new List<int> { 1 };
            // 1 is already present, so it is not added a second time.
            ids.AddIfNotExists(1);
            ids.AddIfNotExists(2);
            Assert.Equal(new[] { 1, 2 }, ids);
        }

        [Fact]
        public void Merge_OverwritesOnlyWhenAsked()
        {
            var a = new Dictionary<int, string> { { 1, "a" }, { 2, "b" } };
            // With false, the existing value for key 2 stays and only the new key 3 is added.
            a.Merge(new Dictionary<int, string> { { 2, "B" }, { 3, "C" } }, false);
            Assert.Equal("b", a[2]);
            Assert.Equal("C", a[3]);
            a.Merge(new Dictionary<int, string> { { 2, "B" } }, true);
            Assert.Equal("B", a[2]);
        }
    }
}
