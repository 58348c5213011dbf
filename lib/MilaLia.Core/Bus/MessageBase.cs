namespace MilaLia.Core.Bus
{
    /// <summary>A message for the bus; Source names who sent it.</summary>
    public abstract class MessageBase
    {
        protected MessageBase(string source)
        {
            Source = source;
        }

        public string Source { get; }
    }
}
