using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using SubSonic;
using System.Linq.Expressions;
using PAAServices.Utilizadores;
using MilaLia.Core.Extensions;
using MilaLia.Core.Extensions.Data;
using InovarDal.DALIDENT;

namespace PAAServices.Utilizadores
{
    public class UserNameCache
    {
        /// <summary>
        /// Keys are boxed objects, so lookups match only when the key's runtime type and value
        /// agree: int 5 and string "5" are different keys.
        /// </summary>
        static Dictionary<object, string> hash;

        static readonly object hashLock = new object();

        public static string GetUserFullName(object id)
        {
            lock (hashLock)
            {
                if (hash == null)
                {
                    FillHash();
                }

                // Unknown IDs give "" rather than throwing.
                if (!hash.ContainsKey(id))
                {
                    return ""; // isto nem deveria acontecer
                }
                return hash[id];
            }
        }

        public static void ClearHashUtilizadores()
        {
            lock (hashLock)
            {
                hash = null;
            }
        }

        /// <summary>
        /// esta hash é preenchida a primeira vez que se pede o nome de um utilizador
        /// Primeiro carrega a tabela LigacaoUtilizadorProfessor (com o nome do professor associado)
        /// Dai tira a lista de ids de utilizadores
        /// Depois vai à tabela NomesUtilizadores, para tentar encontrar qualquer nome que falte
        /// </summary>
        private static void FillHash()
        {
            hash = new Dictionary<object, string>();
            #region colocar utilizadores de todos

            using (var dtNomes = InovarDal.DALIDENT.DALIDENTShared.DB.Select(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador + " Fk_Utilizador", Professor.Columns.Nome + " Nome")
                .From(LigacaoUtilizadorProfessor.Schema)
                .InnerJoin(Professor.Pk_ProfessorColumn, LigacaoUtilizadorProfessor.Fk_ProfessorColumn)
                .ExecuteDataSet().Tables[0])
            {
                var idsUtilizadoresSeleccao = dtNomes.Distinct("Fk_Utilizador").ToList();
                // Adds -1 so the CSV is never empty; with no linked teachers the query still reads
                // NOT IN (-1).
                idsUtilizadoresSeleccao.Add(-1);
                var utilizadoresSeleccaoCSV = string.Join(",", idsUtilizadoresSeleccao);

                // Teacher names win; NomesUtilizadores only fills in users who have no teacher
                // link.
                using (var dt = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.Mysql, "SELECT Fk_Utilizador, Nome FROM NomesUtilizadores WHERE FK_Utilizador NOT IN ({0})".FormatWith(utilizadoresSeleccaoCSV)))
                {
                    dtNomes.Merge(dt);
                }

                foreach (System.Data.DataRow r in dtNomes.Rows)
                {
                    // Rows are keyed by the boxed int read through Try, and a later row overwrites
                    // an earlier one for the same user.
                    hash[r.Try("Fk_Utilizador", 0)] = r.Try("Nome", "");
                }
            }

            #endregion
        }

        public static void AddItem(object pkUtilizador, string Nome)
        {
            // While the cache is unloaded the item is skipped; the next FillHash reads it from the
            // database.
            lock (hashLock)
            {
                if (hash != null)
                {
                    hash[pkUtilizador] = Nome;
                }
            }
        }


        /// <summary>
        /// insere nome de utilizador.
        /// este método é usado para inserir manualmente nomes de utilizadores G+
        /// </summary>
        /// <param name="providerUserKey"></param>
        /// <param name="nome"></param>
        public static void InsertItem(string providerUserKey, string nome)
        {
            // Inserts into the database only and leaves the cache alone, so the name shows up only
            // after the cache reloads.
            SqlParameter p1 = new SqlParameter("@id", providerUserKey);
            SqlParameter p2 = new SqlParameter("@nome", nome);
            string query = "INSERT INTO NomesUtilizadores (FK_Utilizador, Nome) VALUES (@id, @nome)";
            MilaLia.Core.SQL.X(MilaLia.Core.Shared.BdItem.Mysql, query, p1, p2);
        }

        /// <summary>
        /// Update nome de utilizador
        /// </summary>
        /// <param name="providerUserKey"></param>
        /// <param name="nome"></param>
        public static void UpdateItem(string providerUserKey, string nome)
        {
            SqlParameter p1 = new SqlParameter("@id", providerUserKey);
            SqlParameter p2 = new SqlParameter("@nome", nome);
            string query = "update NomesUtilizadores set Nome = @nome where fk_utilizador = @id";
            MilaLia.Core.SQL.X(MilaLia.Core.Shared.BdItem.Mysql, query, p1, p2);
            lock (hashLock)
            {
                if (hash != null)
                {
                    // FillHash stores int keys, so a numeric key is stored as int to replace the
                    // loaded entry.
                    int idUtilizador;
                    hash[int.TryParse(providerUserKey, out idUtilizador) ? (object)idUtilizador : providerUserKey] = nome;
                }
            }
        }

        public static void RemoveItem(object pkUtilizador)
        {
            lock (hashLock)
            {
                if (hash != null)
                {
                    hash.Remove(pkUtilizador);
                }
            }
        }
    }
}
