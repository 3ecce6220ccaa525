using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Repositories;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>
    /// The colour each airline's parking is drawn in, read from parkingSpecs.dat (lines
    /// "CODE,R,G,B"); an airline without a line gets the default parking colour.
    /// </summary>
    public class SYRITIAParkingSpecHandler
    {
        private readonly Dictionary<string, Color> colors = new Dictionary<string, Color>();
        private readonly IColorSettingsRepository colorSettings;

        public SYRITIAParkingSpecHandler(string fileName, IColorSettingsRepository colorSettings)
        {
            this.colorSettings = colorSettings;
            if (!File.Exists(fileName)) return;
            foreach (var line in File.ReadAllLines(fileName).Where(l => l.Trim().Length > 0 && !l.StartsWith(";")))
            {
                var record = new ColorDataRecord();
                record.DeSerializeString(line);
                colors[record.Name.ToUpperInvariant()] = record.Color;
            }
        }

        /// <summary>The airline codes that have a colour.</summary>
        public List<string> List => colors.Keys.ToList();

        public Color GetColor(string airlineCode)
        {
            return colors.TryGetValue((airlineCode ?? "").Trim().ToUpperInvariant(), out var color)
                ? color : colorSettings.GetColor(SYRITIAColorType.PARKING_DEFAULT);
        }
    }
}
