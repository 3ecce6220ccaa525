using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Nodes;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.ObjectProperties;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.General.Exceptions;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>Members of U that its callers use and SYRITIAUtil.cs lacks.</summary>
    public static partial class U
    {
        /// <summary>Parking radius by parking type name, from the PARKING settings.</summary>
        public static Dictionary<string, double> ParkingRadiusDictionary = new Dictionary<string, double>();

        private static readonly Dictionary<string, double> defaultParkingRadius = new Dictionary<string, double>
        {
            { "DOCK_GA", 20.0 }, { "GATE_HEAVY", 36.0 }, { "GATE_MEDIUM", 23.0 }, { "GATE_SMALL", 18.0 }, { "NONE", 15.0 },
            { "RAMP_CARGO", 50.0 }, { "RAMP_GA", 20.0 }, { "RAMP_GA_LARGE", 18.0 }, { "RAMP_GA_MEDIUM", 14.0 },
            { "RAMP_GA_SMALL", 10.0 }, { "RAMP_MIL_CARGO", 44.0 }, { "RAMP_MIL_COMBAT", 26.0 }, { "FUEL", 16.0 }, { "VEHICLE", 5.0 }
        };

        public static void GenerateParkingRadiusDictionary()
        {
            ParkingRadiusDictionary.Clear();
            foreach (KeyValuePair<string, double> entry in defaultParkingRadius)
                ParkingRadiusDictionary[entry.Key] = G.Settings.GetValue("PARKING", entry.Key, entry.Value);
        }

        /// <summary>The taxi points of the current airport, in index order of their collection.</summary>
        public static List<TaxiwayPoint> GetTaxiPointList()
        {
            return CollectionItems<TaxiwayPoint>(SceneryObjectType.TaxiwayPointCollection);
        }

        public static List<TaxiwayPath> GetTaxiPathList()
        {
            return CollectionItems<TaxiwayPath>(SceneryObjectType.TaxiwayPathCollection);
        }

        private static List<T> CollectionItems<T>(SceneryObjectType collectionType) where T : SceneryBase
        {
            var list = new List<T>();
            if (FSEnvironment.CurrentAirport == null) return list;
            foreach (SceneryBase node in FSEnvironment.CurrentAirport.Items)
                if (node.Type == collectionType)
                    list.AddRange(node.Items.OfType<T>());
            return list;
        }

        /// <summary>Whether the project holds terrain polygons, which the terrain compiler builds.</summary>
        public static bool ProjectHasTerrainElements()
        {
            return FSEnvironment.SceneryFile != null && HasType(FSEnvironment.SceneryFile, SceneryObjectType.ShapePolygon);
        }

        private static bool HasType(SceneryBase node, SceneryObjectType type)
        {
            return node.Items.Any(item => item.Type == type || HasType(item, type));
        }

        /// <summary>Whether the library object is one of the simulator's stock objects (modelList.dat).</summary>
        public static bool LibraryObjectIsStock(Guid guid)
        {
            return FSGlobal.StockObjectList.ContainsKey(guid);
        }

        /// <summary>The layer record of the shape's kind; a kind without one may use every layer and defaults to the middle.</summary>
        public static ShapeLayerRecord GetShapeLayerRecord(SYRITIAShapeBase shape)
        {
            string key = shape.ShapeType.ToString();
            ShapeLayerRecord record;
            if (G.LayerRecords.TryGetValue(key, out record)) return record;
            int layers = (G.Layers as SYRITIALayerCollection)?.MaxLayers ?? 100;
            return new ShapeLayerRecord(key, layers / 2, 0, layers - 1);
        }

        private static readonly ToolTip textBoxToolTip = new ToolTip();

        private static readonly Color[] taxiNameColors =
        {
            Color.Red, Color.Blue, Color.DarkGreen, Color.DarkOrange, Color.Purple, Color.Teal, Color.Brown,
            Color.DeepPink, Color.Olive, Color.Navy, Color.Maroon, Color.DarkCyan
        };

        /// <summary>Today as the number yyyyMMdd.</summary>
        public static int CurrentDateToInt()
        {
            return int.Parse(DateTime.Today.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture));
        }

        /// <summary>Shows a text box's whole text as its tool tip, for paths too long to read in the box.</summary>
        public static void DisplayTextBoxToolTip(object sender, EventArgs e)
        {
            var control = (Control)sender;
            textBoxToolTip.SetToolTip(control, control.Text);
        }

        /// <summary>Whether the user may edit the object: a locked one only when editing locked objects is allowed.</summary>
        public static bool CanEdit(SceneryBase sceneryObject)
        {
            return sceneryObject != null && !(G.NoEditOnLock && sceneryObject.LockStatus != LockStatus.Unlocked);
        }

        /// <summary>Sets every apron's DrawSurface and DrawDetail flags to the stock value (drawn).</summary>
        public static void SetDefaultApronDrawFlags()
        {
            foreach (Apron apron in GetApronList(FSEnvironment.CurrentAirport))
            {
                apron.DrawSurface = true;
                apron.DrawDetail = true;
            }
        }

        /// <summary>Sets every taxi path's DrawSurface and DrawDetail flags to the value given.</summary>
        public static void SetDefaultTaxiDrawFlags(bool draw)
        {
            foreach (TaxiwayPath path in GetTaxiPathList())
            {
                path.DrawSurface = draw;
                path.DrawDetail = draw;
            }
        }

        public static T ParseEnum<T>(string value)
        {
            return (T)Enum.Parse(typeof(T), value, true);
        }

        /// <summary>A dot of the colour given at the shape's centre.</summary>
        public static PPath CenterSpot(Color color)
        {
            PPath spot = PPath.CreateEllipse(-1F, -1F, 2F, 2F);
            spot.Brush = new SolidBrush(color);
            spot.Pen = null;
            return spot;
        }

        /// <summary>The brush a selected object is filled with: the locked colour when it is locked.</summary>
        public static Brush SelectionBrush(SceneryBase sceneryObject)
        {
            return new SolidBrush(G.ColorSettings.GetColor(sceneryObject.LockStatus == LockStatus.Locked
                ? SYRITIAColorType.SYRITIA_LOCKED_ITEM : SYRITIAColorType.SYRITIA_SELECTED_ITEM));
        }

        /// <summary>Where the pointer is, on the earth.</summary>
        public static FSPoint GetCurrentMouseCoordinates(PInputEventArgs e)
        {
            return CoordinateTransforms.OffsetXYtoCoordinates(e.Position, FSEnvironment.CoordMathMethod);
        }

        /// <summary>The colour that taxi paths of one taxiway name are drawn in.</summary>
        public static Color GetTaxiColorByIndex(int index)
        {
            return taxiNameColors[Math.Abs(index) % taxiNameColors.Length];
        }

        /// <summary>The name without the characters a file name can't hold.</summary>
        public static string ValidateProjectName(string name)
        {
            return new string(name.Trim().Where(c => Array.IndexOf(System.IO.Path.GetInvalidFileNameChars(), c) < 0).ToArray());
        }

        /// <summary>Sets the control to the value, held within the control's range.</summary>
        public static void InRangeValue(NumericUpDown control, decimal value)
        {
            control.Value = Math.Max(control.Minimum, Math.Min(control.Maximum, value));
        }

        /// <summary>A copy of the image at the size given.</summary>
        public static Bitmap ResampleImage(Image image, Size size)
        {
            try
            {
                var result = new Bitmap(size.Width, size.Height);
                using (Graphics g = Graphics.FromImage(result))
                {
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                    g.DrawImage(image, new Rectangle(Point.Empty, size));
                }
                return result;
            }
            catch (Exception ex)
            {
                throw new OperationFailedException(OperationFailedExceptionType.BackgroundImageResampleError, ex.Message);
            }
        }

        /// <summary>A VASI's lateral offset from the centre line as its distance from the runway edge.</summary>
        public static double BiasX2EdgeOffset(Runway runway, double biasX)
        {
            return Math.Sign(biasX) * (Math.Abs(biasX) - runway.Width / 2);
        }

        public static double EdgeOffset2BiasX(Runway runway, double edgeOffset)
        {
            return Math.Sign(edgeOffset) * (Math.Abs(edgeOffset) + runway.Width / 2);
        }

        /// <summary>A VASI's offset along the runway from its centre as its distance from the end's threshold.</summary>
        public static double BiasZ2ThresholdOffset(Runway runway, RunwayEnd end, double biasZ)
        {
            return end == RunwayEnd.Primary ? biasZ + runway.Length / 2 : runway.Length / 2 - biasZ;
        }

        public static double ThresholdOffset2BiasZ(Runway runway, RunwayEnd end, double thresholdOffset)
        {
            return end == RunwayEnd.Primary ? thresholdOffset - runway.Length / 2 : runway.Length / 2 - thresholdOffset;
        }
    }
}
