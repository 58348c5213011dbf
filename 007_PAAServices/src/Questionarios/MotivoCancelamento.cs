/*
 * Cancellation-reason record stored with SisoDb, with text, active and official flags. IsNew
 * treats an Id of 0 as not yet stored.
 */
using System;
using SisoDb;

namespace PAAServices.Questionarios
{
    public class MotivoCancelamento
    {
        /// <summary>
        /// Id base de dados
        /// </summary>
        public Int32 Id { get; set; }

        public String Texto { get; set; }
        public Boolean Ativo { get; set; }
        public Boolean Oficial { get; set; }

        public Boolean IsNew()
        {
            return Id == 0;
        }
    }
}
