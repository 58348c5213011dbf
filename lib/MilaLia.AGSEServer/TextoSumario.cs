using System.Linq;

namespace MilaLia.AGSEServer.Core
{
    /// <summary>The outcome of the certification check of a lesson summary's text.</summary>
    public class ValidacaoTextoSumario
    {
        public bool Bloqueado { get; set; }
        public string Mensagem { get; set; } = "";
    }

    /// <summary>
    /// The text rules the certification (AGSE) sets on lesson summaries, as the summary helpers
    /// call them once AGSE_Manager.ValidarTextoSumarios is on.
    /// </summary>
    public static class TextoSumarioExtensions
    {
        /// <summary>
        /// A summary's text is blocked when it says nothing: empty, or without a single letter or
        /// digit (only spaces, punctuation or line breaks). The helpers' own checks (no text, five
        /// blank lines) stand beside this one.
        /// </summary>
        public static ValidacaoTextoSumario ValidarTextoSumario(this string texto)
        {
            if (string.IsNullOrWhiteSpace(texto) || !texto.Any(char.IsLetterOrDigit))
                return new ValidacaoTextoSumario { Bloqueado = true, Mensagem = "O texto do sumário tem de descrever a aula." };
            return new ValidacaoTextoSumario();
        }
    }
}
