using MilaLia.Core.Shared;

namespace MilaLia.Core
{
    /// <summary>The maker's shared instances' databases, under the names some callers give them.</summary>
    public static class Instancia
    {
        public const BdItem Administracao = BdItem.Administracao;
        public const BdItem I9_Madeira = BdItem.I9_Madeira;
    }

    public static class InovarBD
    {
        public const BdItem Adotar = BdItem.Adotar;
    }
}
