/*
 * Holds one history line of text; several commands return it with empty LogText.
 */
using System.ComponentModel.DataAnnotations;
using MilaLia.Core.Extensions;

namespace PAAServices.Atividades
{
    public class RegistoHistorico 
    {
        public string LogText { get; set; }

        public RegistoHistorico() { }
    }
}
