using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Runtime.CompilerServices;
using MilaLia.Core;

[assembly: InternalsVisibleTo("MilaLia.Libraries.Tests")]

namespace MilaLia.Avaliacoes
{
    /// <summary>
    /// The where clause of a listing, its values as parameters. A value that is null, or a list
    /// that is null, does not filter; an empty list matches no row.
    /// </summary>
    internal sealed class Filtro
    {
        private readonly List<string> condicoes = new List<string>();
        private readonly List<SqlParameter> parametros = new List<SqlParameter>();

        public Filtro Igual(string coluna, object valor)
        {
            if (valor == null) return this;
            condicoes.Add(coluna + " = " + Parametro(valor));
            return this;
        }

        public Filtro Em<T>(string coluna, IEnumerable<T> valores)
        {
            if (valores == null) return this;
            var nomes = valores.Distinct().Select(v => Parametro(v)).ToList();
            condicoes.Add(nomes.Count == 0 ? "1 = 0" : coluna + " in (" + string.Join(", ", nomes) + ")");
            return this;
        }

        /// <summary>A condition with no value of its own, e.g. "NotaValor <> ''".</summary>
        public Filtro Onde(string condicao)
        {
            condicoes.Add(condicao);
            return this;
        }

        public string Where => condicoes.Count == 0 ? "" : " where " + string.Join(" and ", condicoes);

        public SqlParameter[] Parametros => parametros.ToArray();

        private string Parametro(object valor)
        {
            var nome = "@f" + parametros.Count;
            parametros.Add(SQL.Parameter(nome, valor));
            return nome;
        }
    }
}
