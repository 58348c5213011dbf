/*
 * Enums for chart kind, chart size and data origin. This TipoGrafico has an Undefined member,
 * which the TipoGrafico in GraficosPublicacoes lacks.
 */
namespace PAAServices.Graficos
{
    public enum TipoGrafico
    {
        circular,
        barrasPercentagem,
        barrasAbsolutas,
        /// <summary>No kind chosen; charted as absolute bars.</summary>
        Undefined
    }

    public enum TamanhoGrafico
    {
        UmPorUm,
        DoisPorUm,
        TresPorUm
    }

    public enum OrigemGrafico
    {
        AnalisePropostas,
        AnaliseProponentes,
        AnaliseParticipantes,
        NotReally,
        Publico
    }
}
