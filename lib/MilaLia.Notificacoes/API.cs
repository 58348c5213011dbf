namespace MilaLia.Notificacoes
{
    /// <summary>
    /// The notifications API of one system (the name a notification service gives it, ServiceAPI.SYSTEM_NAME).
    /// </summary>
    public class API
    {
        public API(string systemName)
        {
            SystemName = systemName;
        }

        /// <summary>The system whose notifications this API sends and reads.</summary>
        public string SystemName { get; }
    }
}
