/*
 * Pairs a Ficheiro with its PublicacaoAnexo so the two travel together as one plan attachment.
 */
using PAAServices.Ficheiros;

namespace PAAServices.PlanosAnuais
{
    public class AnexoPlano
    {
        public Ficheiro rFicheiro { get; set; }
        public PublicacaoAnexo rPublicacao { get; set; }
    }
}
