/*
 * Shared contract for activity commands: the author, the time and a history entry describing the
 * change.
 */
using System;
using System.Xml.Serialization;
using System.ComponentModel.DataAnnotations;

namespace PAAServices.Atividades
{
    public interface ImCommand
    {
        DateTime CreatedOn { get; set; }
        string CreatedBy { get; set; }

        RegistoHistorico GetCommandPrint();
    }
}
