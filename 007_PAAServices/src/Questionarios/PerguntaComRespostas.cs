using System.Collections.Generic;

namespace PAAServices.Questionarios
{
    /// <summary>
    /// A question text with its list of possible answers; Resposta also carries answer data in
    /// Pergunta.RespostasParaAPI.
    /// </summary>
    public class PerguntaComRespostas
    {
        /// <summary>
        /// Pergunta
        /// </summary>
        public string Pergunta { get; set; }
        /// <summary>
        /// Respostas
        /// </summary>
        public List<Resposta> Respostas { get; set; }

        public class Resposta
        {
            /// <summary>
            /// Identificador da resposta
            /// </summary>
            public string ID { get; set; }
            /// <summary>
            /// Texto da resposta
            /// </summary>
            public string ValorText { get; set; }
        }
    }
}
