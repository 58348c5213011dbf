using System.IO;

namespace MilaLia.Core.Extensions
{
    public static partial class Streams
    {
        /// <summary>The whole content of the stream (from its start when it can seek).</summary>
        public static byte[] ToByteArray(this Stream stream)
        {
            if (stream.CanSeek) stream.Position = 0;
            using (var memory = new MemoryStream())
            {
                stream.CopyTo(memory);
                return memory.ToArray();
            }
        }
    }
}
