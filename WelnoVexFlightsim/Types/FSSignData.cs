using System;
using System.Drawing;
using System.Globalization;

namespace WelnoVex.Flightsim.Types
{
    /// <summary>
    /// One taxi sign symbol: its two-character ident (the sign's kind letter and the character)
    /// and the part of the shared sign bitmap that draws it. A signData.dat line is
    /// "ident,x,y,width,height" in that bitmap's pixels.
    /// </summary>
    public class FSSignData
    {
        public FSSignData(string line, Bitmap signs)
        {
            string[] fields = line.Split(',');
            Ident = fields[0];
            var area = new Rectangle(
                int.Parse(fields[1], CultureInfo.InvariantCulture), int.Parse(fields[2], CultureInfo.InvariantCulture),
                int.Parse(fields[3], CultureInfo.InvariantCulture), int.Parse(fields[4], CultureInfo.InvariantCulture));
            Symbol = signs.Clone(area, signs.PixelFormat);
        }

        public string Ident { get; private set; }

        public Bitmap Symbol { get; private set; }
    }
}
