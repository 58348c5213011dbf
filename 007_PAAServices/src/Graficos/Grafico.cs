/*
 * Holds one chart's settings and its owning user id, which the only constructor requires.
 */
namespace PAAServices.Graficos
{
    public class Grafico
    {
        public int Id { get; set; }
        public string Titulo { get; set; }
        public TipoGrafico Tipologia { get; set; }
        public TamanhoGrafico Tamanho { get; set; }
        public string Opcao1 { get; set; }
        public string Opcao2 { get; set; }

        public int userID { get; set; }

        public OrigemGrafico Origem { get; set; }

        /// <summary>
        /// True while Id is still 0, the int default for an object not yet given one.
        /// </summary>
        public bool IsNew()
        {
            return Id == 0;
        }


        public Grafico(int userID)
        {
            this.userID = userID;
        }
    }
}
