/*
 * A team for one school year, with a name, an active flag and the ids of its member users; IsNew
 * holds while Id is zero.
 */
using System.Collections.Generic;

namespace PAAServices.Equipas
{
    public class Equipa
    {
        public int Id { get; set; }
        public string Nome { get; set; }
        public int AnoLetivo { get; set; }
        public bool Ativo { get; set; }
        public List<int> lUtilizadores { get; set; }
        public bool IsNew() { return Id == 0; }
    }
}
