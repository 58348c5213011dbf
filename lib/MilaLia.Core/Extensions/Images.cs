using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;

namespace MilaLia.Core.Extensions
{
    public static partial class Images
    {
        /// <summary>The image's mean luminance (0.299 R + 0.587 G + 0.114 B) as a fraction from 0 (black) to 1 (white),
        /// measured on a 64 x 64 copy.</summary>
        public static double LuminosityPercentage(this Image image)
        {
            const int side = 64;
            double sum = 0;
            using (var sample = new Bitmap(image, side, side))
                for (var y = 0; y < side; y++)
                    for (var x = 0; x < side; x++)
                    {
                        var c = sample.GetPixel(x, y);
                        sum += 0.299 * c.R + 0.587 * c.G + 0.114 * c.B;
                    }
            return sum / (side * side * 255.0);
        }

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
