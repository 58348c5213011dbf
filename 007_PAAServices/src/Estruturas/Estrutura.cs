/*
 * A structure for one school year, with the user ids of its owner and its coordinator, a display
 * order, a soft-delete flag and who set it, and a list of history strings. IsNew holds while Id is
 * zero.
 */
using System.Collections.Generic;

using MembershipRolesProfiles.Models;
using SisoDb;
using PAAServices.Questionarios;
using PAAServices.Data;
using PAAServices.Log;
using MilaLia.Core.Collections;
using MilaLia.Core.Extensions;

namespace PAAServices.Estruturas
{
    public class Estrutura
    {
        public int Id { get; set; }
        public string Nome { get; set; }
        public int AnoLetivo { get; set; }
        public int IDUtilizador { get; set; }
        public int IDUtilizadorCoordenador { get; set; }
        public int Ordem { get; set; }
        public bool Deleted { get; set; }
        public string DeletedBy { get; set; }
        public List<string> Historico { get; set; }
        public bool IsNew() { return Id == 0; }
    }
}
