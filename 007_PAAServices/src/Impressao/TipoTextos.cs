/*
 * Kinds of printed text, each with a readable Description label.
 */
using System.ComponentModel;

namespace PAAServices.Impressao
{
    public enum TipoTextos
    {
        [Description("Plano anual de atividades")]
        PAA,
        [Description("Avaliação do plano anual de atividades")]
        PAAAvaliacao
    }
}
