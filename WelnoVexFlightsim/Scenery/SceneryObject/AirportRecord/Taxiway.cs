using System;
using System.Drawing;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord
{
    /// <summary>A node of the taxiway network; paths name it by Index.</summary>
    [Serializable]
    public partial class TaxiwayPoint : SceneryObject
    {
        public TaxiwayPoint()
        {
            Type = SceneryObjectType.TaxiwayPoint;
        }

        public int Index { get; set; }
        public TaxiwayPointType PointType { get; set; }
        public ForwardReverse Orientation { get; set; }
        public Color DrawColor { get; set; }
    }

    /// <summary>
    /// A link between two taxiway points: PathStart and PathEnd are the points' indexes, or for a
    /// Parking path PathEnd is the parking spot's index. Width in metres.
    /// </summary>
    [Serializable]
    public partial class TaxiwayPath : SceneryObject
    {
        public TaxiwayPath()
        {
            Type = SceneryObjectType.TaxiwayPath;
        }

        public int PathStart { get; set; }
        public int PathEnd { get; set; }
        public TaxiPathType PathType { get; set; } = TaxiPathType.Taxi;
        public double Width { get; set; } = 20;
        public RunwaySurface Surface { get; set; } = RunwaySurface.Asphalt;
        public PathFlattenType Flatten { get; set; }
        public PathSurfaceQueryType SurfaceQuery { get; set; }
        public bool DrawSurface { get; set; } = true;
        public bool DrawDetail { get; set; } = true;
        public TaxiPathLine LeftEdge { get; set; }
        public TaxiPathLine RightEdge { get; set; }
        public bool LeftEdgeLighted { get; set; }
        public bool RightEdgeLighted { get; set; }
        public bool CenterLine { get; set; }
        public bool CenterLineLighted { get; set; }

        /// <summary>The index of the path's TaxiwayName; -1 for none (runway paths).</summary>
        public int TaxiNameIndex { get; set; }

        public RunwayNumber RunwayNumber { get; set; }
        public RunwayDesignator RunwayDesignator { get; set; }

        /// <summary>
        /// The runway a Runway path lies on, as "R" and its ident ("R09L"); setting it sets
        /// RunwayNumber and RunwayDesignator.
        /// </summary>
        public string RunwayID
        {
            get { return "R" + Runway.Ident(RunwayNumber, RunwayDesignator); }
            set
            {
                string ident = (value ?? string.Empty).TrimStart('R');
                int digits = 0;
                while (digits < ident.Length && char.IsDigit(ident[digits])) digits++;
                int number;
                if (!int.TryParse(ident.Substring(0, digits), out number) || number < 1 || number > 36) return;
                RunwayNumber = (RunwayNumber)number;
                RunwayDesignator = RunwayDesignator.None;
                foreach (RunwayDesignator d in Enum.GetValues(typeof(RunwayDesignator)))
                    if (d != RunwayDesignator.None && ident.Length > digits && d.ToString()[0] == ident[digits]) { RunwayDesignator = d; break; }
            }
        }

        /// <summary>An empty colour means the type's colour from the colour settings.</summary>
        public Color DrawColor { get; set; }
    }

    /// <summary>A parking spot: paths of type Parking end at its Index. Radius and tee offsets in metres.</summary>
    [Serializable]
    public partial class TaxiwayParking : SceneryObject
    {
        public TaxiwayParking()
        {
            Type = SceneryObjectType.TaxiwayParking;
        }

        public int Index { get; set; }
        public ParkingType ParkingType { get; set; } = ParkingType.Ramp_GA_Small;
        public ParkingName ParkingName { get; set; } = ParkingName.Parking;
        public int Number { get; set; }
        public double Radius { get; set; } = 10;
        public PushbackType Pushback { get; set; }
        public string AirlineCodes { get; set; } = string.Empty;
        public float TeeOffset1 { get; set; }
        public float TeeOffset2 { get; set; }
        public float TeeOffset3 { get; set; }
        public float TeeOffset4 { get; set; }
    }

    /// <summary>A taxiway's name; paths refer to it by Index.</summary>
    [Serializable]
    public partial class TaxiwayName : SceneryObject
    {
        public TaxiwayName()
        {
            Type = SceneryObjectType.TaxiwayName;
        }

        public int Index { get; set; }

        /// <summary>The name: the same value as Name.</summary>
        public string TaxiName
        {
            get { return Name; }
            set { Name = value; }
        }
    }

    [Serializable]
    public partial class TaxiwaySign : SceneryObject
    {
        public TaxiwaySign()
        {
            Type = SceneryObjectType.TaxiwaySign;
        }

        /// <summary>The sign's text in the simulator's sign code, as "l1A-&gt;".</summary>
        public string Label { get; set; } = string.Empty;
        public TaxiSignSize Size { get; set; } = TaxiSignSize.Y3;
        public TaxiSignJustification Justification { get; set; } = TaxiSignJustification.RIGHT;
        public bool ClampPitch { get; set; }
        public bool ClampBank { get; set; }

        /// <summary>A sign is a duplicate when it stands where another shows the same label the same way.</summary>
        public override bool IsDuplicateOf(SceneryBase other)
        {
            var sign = other as TaxiwaySign;
            return base.IsDuplicateOf(other) && sign.Label == Label && sign.Size == Size && sign.Justification == Justification;
        }
    }

    // The airport's taxiway collections that the editor names: each holds its records in Items.

    [Serializable]
    public class TaxiPathCollection : SceneryObject
    {
        public TaxiPathCollection() { Type = SceneryObjectType.TaxiwayPathCollection; }
    }

    [Serializable]
    public class TaxiParkingCollection : SceneryObject
    {
        public TaxiParkingCollection() { Type = SceneryObjectType.TaxiwayParkingCollection; }
    }

    [Serializable]
    public class TaxiNameCollection : SceneryObject
    {
        public TaxiNameCollection() { Type = SceneryObjectType.TaxiNameCollection; }
    }
}
