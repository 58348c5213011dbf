/*
 * Holds five text properties that describe one activity, with no behaviour of its own.
 */
namespace PAAServices.ExternalConnection
{
    public class ActivitiesToHtml
    {
        public string Nome { get; set; }

        public string Publico { get; set; }

        public string Datas { get; set; }

        public string Resumo { get; set; }

        public string Dinamizadores { get; set; }
    }
}
