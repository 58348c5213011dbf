/*
 * Records a change to an activity's plurianual flag as a command carrying who made it and when.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace PAAServices.Atividades
{
    public class ApplyPlurianual : ImCommand
    {
        public string CreatedBy { get; set; }
        public DateTime CreatedOn { get; set; }

        public bool plurianual { get; set; }
   
        public ApplyPlurianual() { }

        public ApplyPlurianual(string by, DateTime on, bool plurianual)
        {
            CreatedBy = by;
            CreatedOn = on;
            this.plurianual = plurianual;
        }

        /// <summary>
        /// Returns an entry with empty LogText, so this change adds no readable line to the
        /// history.
        /// </summary>
        public RegistoHistorico GetCommandPrint()
        {
            return new RegistoHistorico() { LogText = ""};
            
        }
    }
}
