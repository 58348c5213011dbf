/*
 * Maps one row of dbo.PAA_ImageActivity: a named image kept as raw bytes and tied to an activity
 * id, where IsNew holds until the database assigns ID.
 */
using ServiceStack.DataAnnotations;
using ServiceStack.OrmLite;

namespace PAAServices.Data.Models
{
    [Schema("dbo")]
    [Alias("PAA_ImageActivity")]
    public class ImageActivity : EuTenhoID
    {
        [AutoIncrement]
        public int ID { get; set; }
        
        public string Name { get; set; }
        public byte[] Image { get; set; }
        public int IdActivity { get; set; }
        public bool IsNew() { return ID == 0; }
        

    }
}
