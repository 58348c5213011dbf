using System.Data;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;

namespace MilaLia.Core.Extensions
{
    /// <summary>Objects to XML text and back with the DataContractSerializer (WCF's), which also takes lists, dictionaries and DataTables.</summary>
    public static class WcfSerialization
    {
        public static string Serialize<T>(this T value)
        {
            object graph = value;
            var table = graph as DataTable;
            if (table != null && string.IsNullOrEmpty(table.TableName))
            {
                // A DataTable writes itself only under a name.
                table = table.Copy();
                table.TableName = "Table";
                graph = table;
            }
            var serializer = new DataContractSerializer(graph?.GetType() ?? typeof(T));
            var text = new StringBuilder();
            using (var writer = XmlWriter.Create(text))
                serializer.WriteObject(writer, graph);
            return text.ToString();
        }

        public static T Deserialize<T>(this string xml)
        {
            var serializer = new DataContractSerializer(typeof(T));
            using (var reader = XmlReader.Create(new StringReader(xml)))
                return (T)serializer.ReadObject(reader);
        }
    }
}
