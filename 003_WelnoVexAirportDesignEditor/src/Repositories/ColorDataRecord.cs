/*
 * Converts one named colour between its object form and a line of colors.dat, keyed by name. Alpha
 * is not stored, so a colour read back is always opaque.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text;
using WelnoVex.General.Interfaces;

namespace WelnoVex.AirportDesignEditor.Repositories
{
    /// <summary>One named map colour, a line "NAME,R,G,B" of colors.dat; NAME is a SYRITIAColorType member or an airline code.</summary>
    public class ColorDataRecord : IDatRecord
    {
        public string Name { get; set; }
        public Color Color { get; set; }

        public string Key => Name;

        public Color GetColor()
        {
            return Color;
        }

        public string SerializeString()
        {
            return string.Join(",", Name, Color.R, Color.G, Color.B);
        }

        public void DeSerializeString(string data)
        {
            var f = data.Split(',');
            Name = f[0].Trim();
            // Every field after the name is parsed as an integer, but only the first three are
            // used. Fewer than three throws, and a value outside 0 to 255, as in "X,0,128,300",
            // makes FromArgb throw.
            var rgb = f.Skip(1).Select(v => int.Parse(v.Trim(), CultureInfo.InvariantCulture)).ToArray();
            Color = Color.FromArgb(rgb[0], rgb[1], rgb[2]);
        }

        public Byte[] SerializeBytes()
        {
            return Encoding.UTF8.GetBytes(SerializeString());
        }
    }
}
