namespace MilaLia.Avaliacoes.V3
{
    /// <summary>A descriptive assessment: a text in place of a grade.</summary>
    public class AvaliacaoDescritiva : V2.Detalhe
    {
        public string Descricao { get; set; }
    }
}
