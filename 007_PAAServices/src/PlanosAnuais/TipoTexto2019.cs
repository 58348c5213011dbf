/*
 * Lists the text section kinds, each labelled through a Description attribute.
 */
using System.ComponentModel;
using System.Web;

namespace PAAServices.PlanosAnuais
{
    public enum TipoTexto2019
    {
        /// <summary>
        /// Values are non-contiguous, so a numeric range misses members.
        /// </summary>
        [Description("Apresentação/introdução")] Apresentacao = 987987987,

        [Description("Notas finais do período")]
        Periodo = 2,
        [Description("Reflexão final/conclusão")]
        Reflexao = 654654654
    }
}
