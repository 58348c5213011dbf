using System;
using static PAAServices.Data.Connection;
using PAAServices.Data.Models;
using ServiceStack.OrmLite;

namespace PAAServices.DadosEscola
{
    /// <summary>
    /// Contém os dados principais da escola
    /// </summary>
    public class DadosEscola
    {
        /// <summary>
        /// Único permanente da escola
        /// </summary>
        public int Id { get; set; }
        /// <summary>
        /// Nome da Escola 
        /// </summary>
        public string Nome { get; set; }
        /// <summary>
        /// Morada com código postal incluído
        /// </summary>
        public string Morada { get; set; }           
        /// <summary>
        /// E-email da escola
        /// </summary>
        public string Email { get; set; }
        /// <summary>
        /// Lista de telefones da escola (fixo e telemóvel)
        /// </summary>
        public string Telefone { get; set; }           
        /// <summary>
        /// Lista de faxs da escola
        /// </summary>
        public string Fax { get; set; }
        /// <summary>
        /// Contribuinte fiscal da escola
        /// </summary>
        public string Nif { get; set; }

        /// <summary>
        /// Mail server settings are stored with the school record.
        /// </summary>
        public string SMTP { get; set; }
        public string LoginSMTP { get; set; }
        public string PasswSMTP { get; set; }
        public string PortaSMTP { get; set; }
        public bool SMTPEnableSSL { get; set; }
        public bool DisponibilizarEndPoints { get; set; }
        public bool NotificacoesNumHorario { get; set; }
        /// <summary>
        /// Only the time of this value is meaningful when NotificacoesNumHorario is set.
        /// </summary>
        public DateTime HorarioNotificacao { get; set; }

        /// <summary>
        /// An Id of 0 marks a record that is not yet in the database.
        /// </summary>
        public bool IsNew()
        {
            return Id == 0;
        }
    }
}
