using System.Globalization;

namespace WelnoVex.AirportDesignEditor.ObjectProperties
{
    /// <summary>
    /// The layers one kind of shape may be drawn in, read from one line of the layer data file:
    /// Key,DefaultLayer,MinimumLayer,MaximumLayer (Key is the ShapeType's name).
    /// </summary>
    public class ShapeLayerRecord
    {
        public ShapeLayerRecord(string key, int defaultLayer, int minimumLayer, int maximumLayer)
        {
            Key = key;
            DefaultLayer = defaultLayer;
            MinimumLayer = minimumLayer;
            MaximumLayer = maximumLayer;
        }

        public ShapeLayerRecord(string entry)
        {
            var fields = entry.Split(',');
            Key = fields[0].Trim();
            DefaultLayer = int.Parse(fields[1], CultureInfo.InvariantCulture);
            MinimumLayer = int.Parse(fields[2], CultureInfo.InvariantCulture);
            MaximumLayer = int.Parse(fields[3], CultureInfo.InvariantCulture);
        }

        public string Key { get; }
        public int DefaultLayer { get; }
        public int MinimumLayer { get; }
        public int MaximumLayer { get; }
    }
}
