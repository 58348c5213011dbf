using System;
using System.Collections.Generic;
using ServiceStack.OrmLite;
using System.Data;
using ServiceStack.OrmLite.SqlServer;
using System.Linq;
using System.Linq.Expressions;

namespace PAAServices.Data.Models
{
    public static class ExtensionMethods
    {
        /// <summary>
        /// Inserts when ID is 0 and updates otherwise, so a new entity must keep ID 0 until this
        /// call. After an insert the generated identity is written back into e, and the same
        /// instance is returned.
        /// </summary>
        public static T Save<T>(this IDbConnection db, T e) where T : EuTenhoID, new()
        {
            if (e.ID == 0)
            {
                db.Insert(e);
                // Reads the identity from this same connection, so nothing else may insert on it
                // between these two calls. The cast assumes the value fits in an int.
                e.ID = (int)db.GetLastInsertId();
            }
            else
            {
                db.Update(e);
            }
            return e;
        }

        /// <summary>
        /// Overloaded Select(SqlExpression) that uses a **conventional Lambda** to generate a SqlExpression predicate.
        /// </summary>
        public static IDataReader SelectToReader<T>(this IDbConnection db, Expression<Func<T, bool>> predicate)
        {
            return db.Exec(cmd => {
                return cmd.SelectToReader(predicate);
            });
        }
        /// <summary>
        /// Overloaded Select(SqlExpression) that uses a **conventional Lambda** to generate a SqlExpression predicate.
        /// </summary>
        public static IDataReader SelectToReader<T>(this IDbCommand dbCmd, Expression<Func<T, bool>> predicate)
        {
            // Turns the lambda into a full SELECT through the configured dialect, so the predicate
            // can only use members and operations the expression visitor can translate.
            var q = OrmLiteConfig.DialectProvider.ExpressionVisitor<T>()
                  .Where(predicate);
            var sql = q.ToSelectStatement();

            dbCmd.CommandText = sql;
            foreach (var p in q.Params) dbCmd.AddParam(p.Key, p.Value);
            // The reader is handed to the caller unread, so the caller must close it before
            // running another command on this connection.
            return dbCmd.ExecuteReader();
        }
        public static bool SqlValueOrDefault(this bool? source)
        {
            // A null database value counts as false.
            return source.HasValue ? source.Value : false;
        }

        /// <summary>
        /// Obtém a lista de nomes de colunas de uma tabela
        /// </summary>
        /// <param name="db">Conexão à BD</param>
        /// <param name="tableName">Nome da tabela</param>
        public static List<string> GetColumnNames(this IDbConnection db, string tableName)
        {
            var result = new List<string>();

            using (IDbCommand cmd = db.CreateCommand())
            {
                // Asks SQL Server for the table's columns through sp_columns, one row per column.
                // An unknown table gives an empty list instead of an error.
                cmd.CommandText = "exec sp_columns @table_name";
                IDbDataParameter param = cmd.CreateParameter();
                param.ParameterName = "@table_name";
                // A null name is sent as DBNull because ADO.NET does not accept a plain null
                // parameter value.
                param.Value = (object)tableName ?? DBNull.Value;
                cmd.Parameters.Add(param);

                IDataReader reader = cmd.ExecuteReader();

                while (reader.Read())
                {
                    int ordinal = reader.GetOrdinal("COLUMN_NAME");
                    // The position of COLUMN_NAME is looked up by name for each row, so it does
                    // not depend on the column order of the result.
                    result.Add(reader.GetString(ordinal));
                }
                reader.Close();
            }

            return result;
        }

        /// <summary>
        /// Verifica se a tabela tem determinada coluna
        /// </summary>
        /// <param name="db">Conexão à BD</param>
        /// <param name="tableName">Nome da tabela a analisar</param>
        /// <param name="columnName">Nome da coluna a verificar</param>
        public static bool TableHasColumn(this IDbConnection db, string tableName, string columnName)
        {
            // The match is an exact, case-sensitive string comparison against the names sp_columns
            // returns.
            return db.GetColumnNames(tableName).Contains(columnName);
        }

        /// <summary>
        /// Acrescenta uma coluna à tabela
        /// </summary>
        /// <typeparam name="T">Classe que representa a tabela</typeparam>
        /// <param name="db">Conexão à BD</param>
        /// <param name="fd">A definição do campo a acrescentar</param>
        public static void AddColumnIfNotExists<T>(this IDbConnection db, FieldDefinition fd)
        {
            // The table name comes from the OrmLite model definition (an Alias, if one is set), so
            // it matches the name actually used in the database.
            string tableName = ModelDefinition<T>.Definition.ModelName;
            string columnName = fd.FieldName;

            if (db.TableHasColumn(tableName, columnName))
                return;

            // acrescenta a coluna
            db.AddColumn(typeof(T), fd);
        }

        /// <summary>
        /// Returns true only when the column was added. The overrides below change the shared
        /// cached FieldDefinition even when the column already exists.
        /// </summary>
        public static bool AddColumnIfNotExists<T>(this IDbConnection db, Expression<Func<T, object>> field, int? lenght = null, string defaultValue = "", bool isNullable = true)
        {
            var mododelDefinition = ModelDefinition<T>.Definition;
            var tableName = mododelDefinition.ModelName;
            var fd = mododelDefinition.GetFieldDefinition(field);

            // An empty default leaves the model's own default value in place.
            if (!string.IsNullOrEmpty(defaultValue))
                fd.DefaultValue = defaultValue;
            if (lenght.HasValue)
                fd.FieldLength = lenght;
            // Nullability is only changed when the field is not both a primary key and unique.
            if (!(fd.IsPrimaryKey && fd.IsUnique))
                fd.IsNullable = isNullable;

            string columnName = fd.FieldName;

            if (db.TableHasColumn(tableName, columnName))
                return false;

            db.AddColumn(typeof(T), fd);

            return true;
        }


        /// <summary>
        /// Apaga uma coluna da tabela
        /// </summary>
        /// <typeparam name="T">Classe que representa a tabela</typeparam>
        /// <param name="db">Conexão à BD</param>
        /// <param name="fd">nome do campo a apagar</param>
        public static void DropColumnIfExists<T>(this IDbConnection db, string fd)
        {
            string tableName = ModelDefinition<T>.Definition.ModelName;

            if (!db.TableHasColumn(tableName, fd))
                return;

            // Checking first lets this run repeatedly during schema upgrades without failing on a
            // column that is already gone.
            db.DropColumn(typeof(T), fd);

        }

        /// <summary>
        /// Verifica se uma coluna já existe na tabela
        /// </summary>
        /// <typeparam name="T">Tabela onde verificar</typeparam>
        /// <param name="db">Conexão à BD</param>
        /// <param name="fd">Nome da coluna a verificar</param>
        public static bool ColumnExists<T>(this IDbConnection db, string fd)
        {
            string tableName = ModelDefinition<T>.Definition.ModelName;
            return db.TableHasColumn(tableName, fd);
        }

    }

}
