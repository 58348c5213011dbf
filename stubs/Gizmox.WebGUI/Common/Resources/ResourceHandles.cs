// Stand-in for Gizmox.WebGUI.Common.Resources: a handle names an image or file that the web host
// would serve by URL. Here a handle gives its bytes, and converts to the Image that a WinForms
// control shows (null when there is nothing to show).
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;

namespace Gizmox.WebGUI.Common.Resources
{
    public abstract class ResourceHandle
    {
        protected ResourceHandle()
        {
        }

        protected ResourceHandle(string name)
        {
            Name = name;
        }

        /// <summary>The name that identifies the resource within its kind of handle.</summary>
        public string Name { get; }

        /// <summary>The resource's content, or null when there is none.</summary>
        protected internal abstract Stream OpenStream();

        public static implicit operator Image(ResourceHandle handle)
        {
            var stream = handle?.OpenStream();
            if (stream == null) return null;
            using (stream)
            using (var image = Image.FromStream(stream))
                return new Bitmap(image);
        }
    }

    /// <summary>A file embedded in an assembly, named by its manifest name or by its file name.</summary>
    public class AssemblyResourceHandle : ResourceHandle
    {
        private readonly Assembly assembly;

        public AssemblyResourceHandle(Assembly assembly, string name) : base(name)
        {
            this.assembly = assembly;
        }

        protected internal override Stream OpenStream()
        {
            var names = assembly.GetManifestResourceNames();
            var found = names.FirstOrDefault(n => n == Name) ?? names.FirstOrDefault(n => n.EndsWith("." + Name));
            return found == null ? null : assembly.GetManifestResourceStream(found);
        }
    }
}

// The callers find ImageResourceHandle beside LinkParameters, in Gizmox.WebGUI.Common.
namespace Gizmox.WebGUI.Common
{
    using Gizmox.WebGUI.Common.Resources;

    public class ImageResourceHandle : ResourceHandle
    {
        private readonly byte[] data;

        public ImageResourceHandle(byte[] data, string contentType)
        {
            this.data = data;
        }

        public ImageResourceHandle(Stream data, string contentType)
        {
            using (var copy = new MemoryStream())
            {
                data.CopyTo(copy);
                this.data = copy.ToArray();
            }
        }

        protected internal override Stream OpenStream() => data == null ? null : new MemoryStream(data, false);
    }
}

namespace Gizmox.WebGUI.Common.Resources
{
    using Gizmox.WebGUI.Common.Gateways;

    /// <summary>
    /// A resource that a gateway serves: the host sends the request to the reference's component, which
    /// writes the response itself, so the handle has no content of its own.
    /// </summary>
    public class GatewayResourceHandle : ResourceHandle
    {
        public GatewayResourceHandle(GatewayReference reference)
        {
            Reference = reference;
        }

        public GatewayReference Reference { get; }

        protected internal override Stream OpenStream() => null;
    }
}
