using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;

namespace MilaLia.Core.Extensions
{
    public static partial class Images
    {
        /// <summary>The formats GetImageFormat tells apart by their first bytes.</summary>
        public enum MyImageFormat { Not_Defined, BMP, GIF, JPEG, PNG, TIFF, ICO }

        /// <summary>The format of the image data, read from its signature; Not_Defined when none matches.</summary>
        public static MyImageFormat GetImageFormat(byte[] bytes)
        {
            if (bytes == null || bytes.Length < 4) return MyImageFormat.Not_Defined;
            bool Starts(params byte[] sig) { for (var i = 0; i < sig.Length; i++) if (bytes[i] != sig[i]) return false; return true; }
            if (Starts(0x89, 0x50, 0x4E, 0x47)) return MyImageFormat.PNG;
            if (Starts(0xFF, 0xD8, 0xFF)) return MyImageFormat.JPEG;
            if (Starts(0x47, 0x49, 0x46, 0x38)) return MyImageFormat.GIF;
            if (Starts(0x42, 0x4D)) return MyImageFormat.BMP;
            if (Starts(0x49, 0x49, 0x2A, 0x00) || Starts(0x4D, 0x4D, 0x00, 0x2A)) return MyImageFormat.TIFF;
            if (Starts(0x00, 0x00, 0x01, 0x00)) return MyImageFormat.ICO;
            return MyImageFormat.Not_Defined;
        }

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
