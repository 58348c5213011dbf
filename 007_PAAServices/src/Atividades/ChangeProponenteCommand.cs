/*
 * Records a change of an activity's proponent name and prints it as a history line with the new
 * name, the time and the author.
 */
using System;
using System.ComponentModel.DataAnnotations;
using MilaLia.Core.Extensions;

namespace PAAServices.Atividades
{
    public class ChangeProponenteCommand : ImCommand
    {
        public string CreatedBy { get; set; }
        public DateTime CreatedOn { get; set; }

        public string nomeProponente { get; set; }
   
        public ChangeProponenteCommand() { }

        public ChangeProponenteCommand(string by, DateTime on, string nomeProponente)
        {
            CreatedBy = by;
            CreatedOn = on;
            this.nomeProponente = nomeProponente;
        }

        public RegistoHistorico GetCommandPrint()
        {
            var entry = new RegistoHistorico();
            // MigrarNomeProponente reads these lines back by the 'Proponente alterado para '
            // prefix and a split on ' por ', so changing this wording breaks that lookup.
            entry.LogText = $"Proponente alterado para {nomeProponente} a {CreatedOn.To_ddmmyyyyhhmmss()} por {CreatedBy}";
            return entry;
        }
    }
}
