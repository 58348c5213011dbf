/*
 * One plan objective: an abbreviation, its description and a sort position.
 */
namespace PAAServices.PlanosAnuais
{
    public class ObjetivoPlanoAnual
    {
        public string Sigla { get; set; }
        public string Descricao { get; set; }
        public int Ordem { get; set; }
    }
}
