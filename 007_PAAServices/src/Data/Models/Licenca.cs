/*
 * Maps one row of dbo.PAA_Licenca. Each row holds a licence value and a version tied to a school
 * key, plus audit fields for who created the row and who last changed it, and when. The database
 * assigns ID on insert.
 */
using System;
using ServiceStack.OrmLite;
using ServiceStack.DataAnnotations;

namespace PAAServices.Data.Models
{
    [Schema("dbo")]
    [Alias("PAA_Licenca")]
    public class Licenca : EuTenhoID
    {

        [AutoIncrement]
        public int ID { get; set; }


        public int FK_Escola { get; set; }
        public String LicencaValue { get; set; }
        public String Versao { get; set; }
        public DateTime CreatedOn { get; set; }
        public String CreatedBy { get; set; }
        public DateTime ModifiedOn { get; set; }
        public String ModifiedBy { get; set; }


    }
}
