using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;

namespace MilaLia.Core.Extensions
{
    public static partial class Images
    {
        /// <summary>The image redrawn at width x height in its own format (PNG when it has none of its own); a side of 0 follows the other's proportion, both 0 keep the size.</summary>
        public static byte[] ResizeAs(this Image image, int width = 0, int height = 0)
        {
            var format = image.RawFormat.Guid == ImageFormat.MemoryBmp.Guid ? ImageFormat.Png : image.RawFormat;
            return image.ResizeAs(format, width, height);
        }

        /// <summary>The image redrawn at width x height and encoded in the format; a side of 0 follows the other's proportion, both 0 keep the size.</summary>
        public static byte[] ResizeAs(this Image image, ImageFormat format, int width, int height)
        {
            if (width <= 0 && height <= 0) { width = image.Width; height = image.Height; }
            else if (width <= 0) width = (int)System.Math.Max(1, System.Math.Round((double)image.Width * height / image.Height));
            else if (height <= 0) height = (int)System.Math.Max(1, System.Math.Round((double)image.Height * width / image.Width));
            using (var resized = new Bitmap(width, height))
            {
                using (var graphics = Graphics.FromImage(resized))
                {
                    graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
                    graphics.DrawImage(image, 0, 0, width, height);
                }
                using (var output = new MemoryStream())
                {
                    resized.Save(output, format);
                    return output.ToArray();
                }
            }
        }

        /// <summary>The image the bytes hold.</summary>
        public static Image ToImage(this byte[] bytes)
        {
            return Image.FromStream(new MemoryStream(bytes));
        }
    }
}
