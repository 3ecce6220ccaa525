using System;
using System.Drawing;
using System.IO;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.Flightsim.Scenery.SceneryElement
{
    /// <summary>
    /// A picture laid under the airport: Width by Height metres at Position, turned by Heading,
    /// drawn at Quality percent of its pixels. Giving it a file reads the picture's size, which
    /// is also its size in metres until one is set.
    /// </summary>
    [Serializable]
    public class BackGroundImage : SceneryObject.SceneryObject
    {
        private string filename = string.Empty;

        public BackGroundImage()
        {
            Type = SceneryObjectType.Image;
        }

        public string Filename
        {
            get { return filename; }
            set
            {
                filename = value ?? string.Empty;
                if (!File.Exists(filename)) return;
                using (var stream = File.OpenRead(filename))
                using (var picture = Image.FromStream(stream, false, false))
                {
                    OriginalWidth = picture.Width;
                    OriginalHeight = picture.Height;
                }
                if (Width <= 0 || Height <= 0)
                {
                    Width = OriginalWidth;
                    Height = OriginalHeight;
                }
            }
        }

        public int OriginalWidth { get; private set; }

        public int OriginalHeight { get; private set; }

        public float Width { get; set; }

        public float Height { get; set; }

        public int Quality { get; set; } = 100;
    }

    /// <summary>A guide line from Position along Heading, Length long and Width wide.</summary>
    [Serializable]
    public class Guide : SceneryObject.SceneryObject
    {
        public Guide()
        {
            Type = SceneryObjectType.GuideLine;
        }

        /// <summary>Drawn in approach mode, where the length is shown in nautical miles.</summary>
        public bool ApproachGuide { get; set; }

        public double Length { get; set; }

        public double Width { get; set; } = 1;

        public Color DisplayColor { get; set; } = Color.Yellow;

        public bool NoEndBars { get; set; }
    }

    /// <summary>A note on the map.</summary>
    [Serializable]
    public class Comment : SceneryObject.SceneryObject
    {
        public Comment()
        {
            Type = SceneryObjectType.Label;
        }

        public string Text { get; set; } = string.Empty;
    }

    /// <summary>
    /// A drawing aid: X and Y are its sizes (Y the number of sides of a regular polygon), Z the
    /// degrees of an arc.
    /// </summary>
    [Serializable]
    public class HelperShape : SceneryObject.SceneryObject
    {
        public HelperShape()
        {
            Type = SceneryObjectType.HelperShape;
        }

        public HelperShapeType ShapeType { get; set; } = HelperShapeType.Rectangle;

        public double X { get; set; } = 100;

        public double Y { get; set; } = 100;

        public double Z { get; set; } = 90;
    }

    /// <summary>A marked position on the map.</summary>
    [Serializable]
    public class PositionMarker : SceneryObject.SceneryObject
    {
        public PositionMarker()
        {
            Type = SceneryObjectType.PositionMarker;
        }
    }

    /// <summary>What fuel a fuel trigger offers (the same fuels an airport's Services hold); its items are its area's BiasVertex corners.</summary>
    [Serializable]
    public class FuelTrigger : Services
    {
        public FuelTrigger()
        {
            Type = SceneryObjectType.Trigger2;
        }
    }

    /// <summary>A corner given as an offset east (BiasX) and north (BiasZ) of its object, in feet.</summary>
    [Serializable]
    public class BiasVertex : SceneryBase
    {
        public BiasVertex()
        {
            Type = SceneryObjectType.Trigger3;
        }

        public double BiasX { get; set; }

        public double BiasZ { get; set; }
    }
}
