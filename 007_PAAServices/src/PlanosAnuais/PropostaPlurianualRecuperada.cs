/*
 * Pairs an origin activity id with the new activity id it maps to.
 */
namespace PAAServices.PlanosAnuais
{
   public class PropostaPlurianualRecuperada
    {
        public int IdAtividadeOrigem { get; set; }
        public int IdAtividadeNew { get; set; }
    }
}
