/*
 * Declares questionnaire answer and data source kinds; all members but Vazia carry a Description
 * label.
 */
using System.ComponentModel;
using System.Web;


namespace PAAServices.Questionarios
{
    public enum TipoDeResposta
    {
        [Description("Texto")] Texto = 0,
        [Description("Opção única")] OpcaoUnica = 1,
        [Description("Múltiplas opções")] OpcaoMultipla = 2,
        [Description("Numérico")] Numerico = 3
    }

    public enum FonteDeDados
    {
        /// <summary>
        /// Zero, so an unset FonteDeDados defaults here.
        /// </summary>
        Vazia = 0,
        [Description("Turmas")] Turmas = 1
    }
}
