/*
 * Records a state change of an activity and prints a history line with the state's description,
 * the time and the author.
 */
using System;
using System.ComponentModel.DataAnnotations;
using MilaLia.Core.Extensions;

namespace PAAServices.Atividades
{
    public class ChangeStateCommand : ImCommand
    {
        public string CreatedBy { get; set; }
        public DateTime CreatedOn { get; set; }

        public EstadoAtivade state { get; set; }
   
        public ChangeStateCommand() { }

        public ChangeStateCommand(string by, DateTime on, EstadoAtivade state)
        {
            CreatedBy = by;
            CreatedOn = on;
            this.state = state;
        }

        public RegistoHistorico GetCommandPrint()
        {
            var entry = new RegistoHistorico();
            // MigrarNomeProponente searches for 'Estado alterado para Submetida a ' and takes the
            // text after the last ' por ' as the user, so this format must stay stable.
            entry.LogText = $"Estado alterado para {state.GetDescription()} a {CreatedOn.To_ddmmyyyyhhmmss()} por {CreatedBy}";
            return entry;
        }
    }
}
