namespace MilaLia.Utilizadores.Profiles
{
    /// <summary>The width of the audit text (user and address) that each user base keeps.</summary>
    public static class Bases
    {
        public const int Inovar = 255;
    }
}
