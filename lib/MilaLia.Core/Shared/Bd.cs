namespace MilaLia.Core.Shared
{
    /// <summary>Databases under the short names some callers give them.</summary>
    public static class Bd
    {
        public const BdItem Galmelio = BdItem.Galmelio;
        public const BdItem Pro = BdItem.Pro;
    }
}
