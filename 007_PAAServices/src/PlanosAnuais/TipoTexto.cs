/*
 * Kinds of text in an annual plan, numbered explicitly from 1 to 5. The default zero value
 * therefore matches no named member.
 */
using PAAServices.Atividades;
using System.ComponentModel;

namespace PAAServices.PlanosAnuais
{
    public enum TipoTexto
    {
        [Description("Apresentação/introdução")]
        Apresentacao = 1,
        [Description("Notas finais do 1.º período")]
        PrimeiroPeriodo = 2,
        [Description("Notas finais do 2.º período")]
        SegundoPeriodo = 3,
        [Description("Notas finais do 3.º período")]
        TerceiroPeriodo = 4,
        [Description("Reflexão final/conclusão")]
        Reflexao = 5
    }
}
