/*
 * Data holder with no behaviour: a string Id, a numeric ExternalID, a Processo and a Nome.
 */
namespace PAAServices.Turmas
{
    public class AlunoNaTurma
    {
        public string Id { get; set; }
        public int ExternalID { get; set; }
        public string Processo { get; set; }
        public string Nome { get; set; }
    }
}
