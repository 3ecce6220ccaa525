// Stand-in for apocryph's BitmapManip library: ScaleBitmap, the one call the project makes.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace apocryph.BitmapManip
{
    public static class BitmapManipulator
    {
        /// <summary>A new bitmap of the source scaled by the factor in both directions (at least 1 pixel).</summary>
        public static Bitmap ScaleBitmap(Bitmap source, double scale)
        {
            if (source == null) throw new ArgumentNullException("source");
            if (scale <= 0) throw new ArgumentOutOfRangeException("scale");
            int w = Math.Max(1, (int)Math.Round(source.Width * scale)), h = Math.Max(1, (int)Math.Round(source.Height * scale));
            var result = new Bitmap(w, h);
            using (Graphics g = Graphics.FromImage(result))
            {
                g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                g.PixelOffsetMode = PixelOffsetMode.HighQuality;
                g.DrawImage(source, new Rectangle(0, 0, w, h));
            }
            return result;
        }
    }
}
