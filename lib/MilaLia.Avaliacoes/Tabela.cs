using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Reflection;
using MilaLia.Core;
using MilaLia.Core.Extensions.Data;
using MilaLia.Core.Shared;

namespace MilaLia.Avaliacoes
{
    /// <summary>
    /// One table of the Avaliacoes database per kind of record: an identity Id, one column per
    /// property of the record (text, int, bit, float or datetime), and who saved it last and when.
    /// The table is created when missing.
    /// </summary>
    internal sealed class Tabela<T> where T : V2.Detalhe, new()
    {
        private const BdItem Bd = BdItem.Avaliacoes;
        private static readonly PropertyInfo[] Campos = typeof(T).GetProperties().Where(p => p.CanWrite && p.Name != "Id").ToArray();

        private readonly string nome;
        private bool criada;

        public Tabela(string nome)
        {
            this.nome = nome;
        }

        public List<T> Listar(Filtro filtro)
        {
            Criar();
            return SQL.Q(Bd, "select * from dbo." + nome + filtro.Where + " order by Id", filtro.Parametros)
                .Rows.Cast<DataRow>().Select(Ler).ToList();
        }

        public bool Existe(Filtro filtro)
        {
            Criar();
            return SQL.Q(Bd, "select top 1 Id from dbo." + nome + filtro.Where, filtro.Parametros).Rows.Count > 0;
        }

        /// <summary>Updates the record with its Id, or inserts it when it has none (or that row is
        /// gone); the Id is then set on the record and returned.</summary>
        public int Gravar(T registo, string utilizador)
        {
            Criar();
            var valores = Valores(registo).Concat(new[] { SQL.Parameter("ModificadoPor", utilizador) }).ToList();
            if (registo.Id != 0)
            {
                valores.Add(SQL.Parameter("Id", registo.Id));
                var sets = string.Join(", ", Campos.Select(c => c.Name + " = @" + c.Name));
                if (SQL.X(Bd, "update dbo." + nome + " set " + sets + ", ModificadoPor = @ModificadoPor, ModificadoEm = getdate() where Id = @Id", valores.ToArray()) > 0)
                    return registo.Id;
                valores.RemoveAt(valores.Count - 1);
            }
            var colunas = string.Join(", ", Campos.Select(c => c.Name));
            var nomes = string.Join(", ", Campos.Select(c => "@" + c.Name));
            registo.Id = SQL.Q(Bd, "insert into dbo." + nome + " (" + colunas + ", ModificadoPor, ModificadoEm) values (" + nomes + ", @ModificadoPor, getdate()); select cast(scope_identity() as int)", valores.ToArray()).FirstCell(0);
            return registo.Id;
        }

        public void Apagar(int id)
        {
            Criar();
            SQL.X(Bd, "delete from dbo." + nome + " where Id = @Id", SQL.Parameter("Id", id));
        }

        /// <summary>The record's values as parameters named after its properties, Id aside.</summary>
        internal static SqlParameter[] Valores(T registo)
        {
            return Campos.Select(c =>
            {
                var valor = c.GetValue(registo);
                if (valor is Enum) valor = Convert.ToInt32(valor);
                if (valor is DateTime && (DateTime)valor == default(DateTime)) valor = null;
                return SQL.Parameter(c.Name, valor);
            }).ToArray();
        }

        /// <summary>The record of a row; a column that is missing or null leaves its default.</summary>
        internal static T Ler(DataRow row)
        {
            var registo = new T { Id = row.Try("Id", 0) };
            foreach (var campo in Campos)
            {
                if (!row.Table.Columns.Contains(campo.Name) || row.IsNull(campo.Name)) continue;
                var valor = row[campo.Name];
                campo.SetValue(registo, campo.PropertyType.IsEnum
                    ? Enum.ToObject(campo.PropertyType, Convert.ToInt32(valor))
                    : Convert.ChangeType(valor, campo.PropertyType));
            }
            return registo;
        }

        private void Criar()
        {
            if (criada) return;
            var colunas = string.Join(", ", Campos.Select(c => c.Name + " " + TipoSql(c.PropertyType)));
            SQL.X(Bd, "if object_id('dbo." + nome + "') is null create table dbo." + nome + " (Id int identity(1,1) primary key, " + colunas + ", ModificadoPor nvarchar(255), ModificadoEm datetime)", SQL.EmptyParam);
            criada = true;
        }

        private static string TipoSql(Type tipo)
        {
            if (tipo == typeof(int) || tipo.IsEnum) return "int";
            if (tipo == typeof(bool)) return "bit";
            if (tipo == typeof(double)) return "float";
            if (tipo == typeof(DateTime)) return "datetime";
            return "nvarchar(max)";
        }
    }
}
