/*
 * Maps a stored file, with its name, content bytes and description, to table PAA_Ficheiro, with an
 * ID the database assigns on insert.
 */
using ServiceStack.OrmLite;

using ServiceStack.DataAnnotations;

namespace PAAServices.Data.Models
{
    [Schema("dbo"), Alias("PAA_Ficheiro")]
    public class Ficheiro : EuTenhoID
    {
        /// <summary>
        /// Identificador único de cada ficheiro
        /// </summary>
        [AutoIncrement]
        public int ID { get; set; }
        public string Nome { get; set; }
        public byte[] Conteudo { get; set; }
        public string Descricao { get; set; }
    }
}
