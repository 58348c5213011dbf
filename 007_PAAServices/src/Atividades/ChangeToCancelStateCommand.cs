/*
 * Records the cancellation of an activity, carrying only the author and time. Unlike
 * ChangeStateCommand, its history line names no target state.
 */
using System;
using System.ComponentModel.DataAnnotations;
using MilaLia.Core.Extensions;

namespace PAAServices.Atividades
{
    public class ChangeToCancelStateCommand : ImCommand
    {
        public string CreatedBy { get; set; }
        public DateTime CreatedOn { get; set; }
   
        public ChangeToCancelStateCommand() { }

        public ChangeToCancelStateCommand(string by, DateTime on)
        {
            CreatedBy = by;
            CreatedOn = on;
        }

        public RegistoHistorico GetCommandPrint()
        {
            return new RegistoHistorico() { LogText = $"Atividade cancelada a {CreatedOn.To_ddmmyyyyhhmmss()} por {CreatedBy}" }; ;
        }
    }
}
