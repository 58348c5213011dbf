/*
 * Chart kind and size enums for publications, with no Undefined kind.
 */
namespace PAAServices.GraficosPublicacoes
{
    public enum TipoGrafico
    {
        circular,
        barrasPercentagem,
        barrasAbsolutas
    }

    public enum TamanhoGrafico
    {
        UmPorUm,
        DoisPorUm,
        TresPorUm
    }
}
