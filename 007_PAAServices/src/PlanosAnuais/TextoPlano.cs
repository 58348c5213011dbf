/*
 * Two shapes of plan text: TextoPlano is keyed by TipoTexto, and TextoPlano2019 is keyed by
 * TipoTexto2019 plus a moment id.
 */
namespace PAAServices.PlanosAnuais
{
    public class TextoPlano
    {
        public TipoTexto IdTipoTexto { get; set; }
        public string TextoText { get; set; }
        public string TituloText { get; set; }
    }

    public class TextoPlano2019
    {
        public TipoTexto2019 IdTipoTexto { get; set; }
        public int IdMomento { get; set; }
        public string TextoText { get; set; }
        public string TituloText { get; set; }
    }
}
