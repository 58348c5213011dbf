using ServiceStack.OrmLite;

using ServiceStack.DataAnnotations;
using System;

namespace PAAServices.Data.Models
{
    /// <summary>
    /// Lista de Keywords associadas aos utilizadores
    /// </summary>
    [Schema("dbo"), Alias("PAA_KeyWordUtilizador")]
    public class KeyWordUtilizador : EuTenhoID
    {
        /// <summary>
        /// Identificador único
        /// </summary>
        [AutoIncrement]
        public int ID { get; set; }

        /// <summary>
        /// Id do utlizador a quem estão associadas as keywords
        /// </summary>
        public int IDUtilizador { get; set; }
        /// <summary>
        /// Ano letivo na qual estas keyworkds estão associadas
        /// </summary>
        public int AnoLetivo { get; set; }
        /// <summary>
        /// Lista de Keywords separadas por /
        /// </summary>
        public string KeyWords { get; set; }

        // ***** Campos preenchidos internamente *****
        /// <summary>
        /// Data de criação do registo
        /// </summary>
        public DateTime CreatedOn { get; set; }
        /// <summary>
        /// Nome do utilizador que criou o registo
        /// </summary>
        public string CreatedBy { get; set; }
        /// <summary>
        /// Data da ültima modificação
        /// </summary>
        public DateTime ModifiedOn { get; set; }
        /// <summary>
        /// Usre que efenetuou a última modificação
        /// </summary>
        public string ModifiedBy { get; set; }
    }
}
