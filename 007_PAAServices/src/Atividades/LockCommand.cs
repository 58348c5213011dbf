/*
 * Records the locking of an activity as a command whose history line gives the time and the
 * author.
 */
using System;
using System.ComponentModel.DataAnnotations;
using MilaLia.Core.Extensions;

namespace PAAServices.Atividades
{
    public class LockCommand : ImCommand
    {
        public string CreatedBy { get; set; }
        public DateTime CreatedOn { get; set; }
   
        /// <summary>
        /// The parameterless constructor leaves CreatedBy null and CreatedOn at DateTime.MinValue
        /// until they are set.
        /// </summary>
        public LockCommand() { }
        public LockCommand(string by, DateTime on)
        {
            CreatedBy = by;
            CreatedOn = on;
        }

        public RegistoHistorico GetCommandPrint()
        {
            return new RegistoHistorico() { LogText = $"Atividade bloqueada a {CreatedOn.To_ddmmyyyyhhmmss()} por {CreatedBy}" }; ;
        }
    }
}
