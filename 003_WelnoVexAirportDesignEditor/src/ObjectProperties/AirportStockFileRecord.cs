/*
 * Converts one stock-airport entry between its object form and its dat-file text line. The ident
 * serves as the lookup key.
 */
using System;
using System.Text;
using WelnoVex.General.Interfaces;

namespace WelnoVex.AirportDesignEditor.ObjectProperties
{
    /// <summary>A stock airport and the BGL file that holds it: "ICAO,file" in its dat file.</summary>
    public class AirportStockFileRecord : IDatRecord
    {
        public string Ident { get; set; }
        public string FileName { get; set; }

        public string Key { get { return Ident; } }

        public string SerializeString()
        {
            return Ident + "," + FileName;
        }

        public void DeSerializeString(string data)
        {
            // The line splits at the first comma only, so a file name that holds commas stays
            // whole. A line with no comma, such as "KSEA", becomes the ident, and the file name is
            // empty.
            int comma = data.IndexOf(',');
            Ident = comma < 0 ? data : data.Substring(0, comma);
            FileName = comma < 0 ? string.Empty : data.Substring(comma + 1);
        }

        public Byte[] SerializeBytes()
        {
            return Encoding.UTF8.GetBytes(SerializeString());
        }
    }
}
