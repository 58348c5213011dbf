using System.Data.SqlClient;
using MilaLia.Core;

namespace PAAServices.AnosLetivos
{
    public class AnoLetivo
    {
        public int ID { get; set; }
        /// <summary>
        /// Ano letivo escrito de forma longa. ex: 2012/2013
        /// </summary>
        public string AnoLetivoTexto { get; set; }
        /// <summary>
        /// Utilizado na escolha dos anos letivos
        /// </summary>
        public int AnoLetivoInteiro { get; set; }

        public bool Ativo { get; set; }
    }
}
