using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;

namespace MilaLia.Core.Extensions
{
    public static partial class Images
    {
        /// <summary>The image in the stream, drawn at width x height and encoded in the given format.</summary>
        public static byte[] ResizeAs(this Stream imageStream, ImageFormat format, int width, int height)
        {
            if (imageStream.CanSeek) imageStream.Position = 0;
            using (var source = Image.FromStream(imageStream))
            using (var resized = new Bitmap(width, height))
            {
                using (var graphics = Graphics.FromImage(resized))
                {
                    graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
                    graphics.DrawImage(source, 0, 0, width, height);
                }
                using (var output = new MemoryStream())
                {
                    resized.Save(output, format);
                    return output.ToArray();
                }
            }
        }
    }
}
