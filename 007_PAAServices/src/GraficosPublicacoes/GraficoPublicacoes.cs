/*
 * Holds one chart's settings (title, type, size, two option strings and a questionnaire id) and
 * checks whether Id still has its default zero.
 */
namespace PAAServices.GraficosPublicacoes
{
    public class GraficoPublicacoes
    {
        public int Id { get; set; }
        public string Titulo { get; set; }
        public TipoGrafico Tipologia { get; set; }
        public TamanhoGrafico Tamanho { get; set; }
        public string Opcao1 { get; set; }
        public string Opcao2 { get; set; }
        public string QuestionarioId { get; set; }

        public bool IsNew()
        {
            // Only an Id of exactly 0 returns true; any other value, including a negative one,
            // returns false.
            return Id == 0;
        }
    }
}
