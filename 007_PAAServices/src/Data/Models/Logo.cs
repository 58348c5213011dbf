/*
 * Internal OrmLite row for dbo.PAA_Logo that holds two images as byte arrays, with an ID the
 * database assigns.
 */
using ServiceStack.OrmLite;
using ServiceStack.DataAnnotations;

namespace PAAServices.Data.Models
{
    [Schema("dbo")]
    [Alias("PAA_Logo")]
    internal class Logo : EuTenhoID
    {

        [AutoIncrement]
        public int ID { get; set; }

        public byte[] Conteudo { get; set; }
        public byte[] LogoCapaPAA { get; set; }

    }
}
