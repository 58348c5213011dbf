/*
 * A school with a name, an acronym, a coordinator's user id and an inactive flag; IsNew holds
 * while Id is zero.
 */
using PAAServices.Data;
using PAAServices.Turmas;

using SisoDb;

namespace PAAServices.Escolas
{
    public class Escola
    {
        public int Id { get; set; }
        public string Nome { get; set; }
        public string Sigla { get; set; }
        public int idCoordenador { get; set; }
        public bool Inativa{ get; set; }
        public bool IsNew() { return Id == 0; }
    }
}
