using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Text;

namespace MilaLia.Core
{
    /// <summary>Reads the text files (SQL scripts, CSV lists) that a program embeds in its assembly.</summary>
    public static class EmbeddedResourceLoader
    {
        /// <summary>The embedded file of the calling assembly whose name ends with this file name (any folder, any case), read as UTF-8.</summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string LoadEmbeddedText(string name)
        {
            return LoadEmbeddedText(Assembly.GetCallingAssembly(), name);
        }

        public static string LoadEmbeddedText(Assembly assembly, string name)
        {
            var resource = assembly.GetManifestResourceNames().FirstOrDefault(r =>
                r.Equals(name, StringComparison.OrdinalIgnoreCase) || r.EndsWith("." + name, StringComparison.OrdinalIgnoreCase));
            if (resource == null)
                throw new MissingManifestResourceException("No resource '" + name + "' is embedded in " + assembly.GetName().Name + ".");
            using (var stream = assembly.GetManifestResourceStream(resource))
            using (var reader = new StreamReader(stream, Encoding.UTF8, true))
                return reader.ReadToEnd();
        }
    }
}
