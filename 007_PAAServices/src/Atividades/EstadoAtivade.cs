/*
 * Lists the activity states, each with a readable label in its Description attribute.
 * ChangeStateCommand passes these states to GetDescription when it writes its history line.
 */
using System.ComponentModel;

namespace PAAServices.Atividades
{
    public enum EstadoAtivade
    {
        /// <summary>
        /// Processamento is the zero value, so a default EstadoAtivade is this state.
        /// </summary>
        [Description("Em redação")]
        Processamento,
        [Description("Submetida")]
        Submetida,
        [Description("Submetida (2.ª via)")]
        SubmetidaSegundaVia,
        [Description("Validada")]
        Validada,
        [Description("Aprovada")]
        Aprovada,
        [Description("Devolvida")]
        Devolvida,
        [Description("Avaliada")]
        Avaliada,
        /// <summary>
        /// The three cancelled states keep the stage the activity had reached: submitted, validated
        /// or approved.
        /// </summary>
        [Description("Cancelada (Submetida)")]
        CanceladaSubmetida,
        [Description("Cancelada (Validada)")]
        CanceladaValidada,
        [Description("Cancelada (Aprovada)")]
        CanceladaAprovada,
        [Description("Pendente")]
        Pendente,
        [Description("Inativa")]
        Inativa
    }
}
