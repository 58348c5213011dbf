// Stand-in for SisoDb's structure schemas: the table that holds the documents of one type (known at run time),
// each as JSON beside its id, and the T-SQL that reads and writes them (values as parameters).
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Reflection;
using ServiceStack.Text;

namespace SisoDb.Dynamic
{
    public class StructureTable
    {
        private static readonly ConcurrentDictionary<Type, StructureTable> Tables = new ConcurrentDictionary<Type, StructureTable>();

        public Type StructureType { get; }
        /// <summary>[TypeName + "Structure"], as SisoDb names it.</summary>
        public string Name { get; }
        /// <summary>The int property the store keeps the id in: StructureId, Id or TypeName + "Id".</summary>
        public PropertyInfo IdProperty { get; }
        private readonly ConcurrentDictionary<string, bool> _createdIn = new ConcurrentDictionary<string, bool>();

        /// <summary>
        /// Only a public int property named StructureId, Id or the type name plus Id is taken as
        /// the id here, whereas SisoDb also keys structures by Guid, long or string ids.
        /// </summary>
        private StructureTable(Type type)
        {
            StructureType = type;
            Name = type.Name + "Structure";
            IdProperty = new[] { "StructureId", "Id", type.Name + "Id" }
                .Select(n => type.GetProperty(n, BindingFlags.Public | BindingFlags.Instance))
                .FirstOrDefault(p => p != null && p.PropertyType == typeof(int))
                ?? throw new InvalidOperationException(type.Name + " has no int Id to store it by");
        }

        public static StructureTable For(Type type) => Tables.GetOrAdd(type, t => new StructureTable(t));

        internal static void Forget(string connectionString)
        {
            foreach (var t in Tables.Values) t._createdIn.TryRemove(connectionString, out _);
        }

        private string Quoted => "[" + Name.Replace("]", "]]") + "]";

        public int GetId(object item) => (int)IdProperty.GetValue(item, null);

        public string Serialize(object item) => JsonSerializer.SerializeToString(item, StructureType);

        public object Deserialize(int id, string json)
        {
            var item = JsonSerializer.DeserializeFromString(json, StructureType);
            IdProperty.SetValue(item, id, null);
            return item;
        }

        /// <summary>Creates the table in the connection's database unless it exists.</summary>
        public void Ensure(SqlConnection cn)
        {
            if (_createdIn.ContainsKey(cn.ConnectionString)) return;
            // The whole document sits in one Json column here, while SisoDb also writes each
            // member into index tables that its queries read; so reading a type means reading
            // every row of this table.
            Run(cn, "IF OBJECT_ID(@name, 'U') IS NULL CREATE TABLE " + Quoted
                    + " (StructureId INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Json NVARCHAR(MAX) NOT NULL)",
                new SqlParameter("@name", Name));
            _createdIn[cn.ConnectionString] = true;
        }

        /// <summary>Every document, or those with the ids given.</summary>
        public List<object> Read(SqlConnection cn, IList<int> ids = null)
        {
            Ensure(cn);
            var result = new List<object>();
            if (ids != null && ids.Count == 0) return result;
            using (var cmd = new SqlCommand("SELECT StructureId, Json FROM " + Quoted, cn))
            {
                cmd.CommandTimeout = AdoDriver.TimeoutFor(cn);
                if (ids != null)
                {
                    cmd.CommandText += " WHERE StructureId IN (" + string.Join(", ", ids.Select((id, i) => "@id" + i)) + ")";
                    for (var i = 0; i < ids.Count; i++) cmd.Parameters.AddWithValue("@id" + i, ids[i]);
                }
                cmd.CommandText += " ORDER BY StructureId";
                using (var reader = cmd.ExecuteReader())
                    while (reader.Read()) result.Add(Deserialize(reader.GetInt32(0), reader.GetString(1)));
            }
            return result;
        }

        /// <summary>Stores a new document and sets the id it was given.</summary>
        public void Insert(SqlConnection cn, object item)
        {
            Ensure(cn);
            using (var cmd = new SqlCommand("INSERT INTO " + Quoted + " (Json) VALUES (@json); SELECT CAST(SCOPE_IDENTITY() AS INT)", cn))
            {
                cmd.CommandTimeout = AdoDriver.TimeoutFor(cn);
                cmd.Parameters.AddWithValue("@json", Serialize(item));
                IdProperty.SetValue(item, (int)cmd.ExecuteScalar(), null);
            }
        }

        public void Update(SqlConnection cn, object item)
        {
            Ensure(cn);
            Run(cn, "UPDATE " + Quoted + " SET Json = @json WHERE StructureId = @id",
                new SqlParameter("@json", Serialize(item)), new SqlParameter("@id", GetId(item)));
        }

        public void Delete(SqlConnection cn, int id)
        {
            Ensure(cn);
            Run(cn, "DELETE FROM " + Quoted + " WHERE StructureId = @id", new SqlParameter("@id", id));
        }

        private static void Run(SqlConnection cn, string sql, params SqlParameter[] args)
        {
            using (var cmd = new SqlCommand(sql, cn))
            {
                cmd.CommandTimeout = AdoDriver.TimeoutFor(cn);
                cmd.Parameters.AddRange(args);
                cmd.ExecuteNonQuery();
            }
        }
    }
}
