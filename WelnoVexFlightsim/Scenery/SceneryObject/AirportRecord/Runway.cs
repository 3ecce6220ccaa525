using System;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord
{
    /// <summary>
    /// A runway: Position is its centre, Heading the true heading of its primary end, Length and
    /// Width in metres. Setting the heading numbers both ends from the magnetic heading (the
    /// parent airport's MagVar), the secondary end the reciprocal; setting a primary number or
    /// designator sets the secondary end's reciprocal; the idents follow.
    /// </summary>
    [Serializable]
    public partial class Runway : SceneryObject
    {
        private double heading;
        private RunwayNumber primaryNumber = RunwayNumber.RWY36, secondaryNumber = RunwayNumber.RWY18;
        private RunwayDesignator primaryDesignator, secondaryDesignator;

        public Runway()
        {
            Type = SceneryObjectType.Runway;
            Markings = new RunwayMarkings(this);
            PrimaryApproachLights = new ApproachLight(RunwayEnd.Primary, this);
            SecondaryApproachLights = new ApproachLight(RunwayEnd.Secondary, this);
            PrimaryExtension = new RunwayExtension(RunwayEnd.Primary);
            SecondaryExtension = new RunwayExtension(RunwayEnd.Secondary);
            PrimaryOffsetThreshold = new RunwayExtension(RunwayEnd.Primary);
            SecondaryOffsetThreshold = new RunwayExtension(RunwayEnd.Secondary);
            GenerateRunwayID();
        }

        public override double Heading
        {
            get { return heading; }
            set
            {
                heading = FSMath.BoxBearing(value);
                var airport = Parent as Airport;
                int number = (int)Math.Round(FSMath.BoxBearing(heading - (airport?.MagVar ?? 0)) / 10.0);
                PrimaryRunwayNumber = (RunwayNumber)(number == 0 ? 36 : number);
            }
        }

        public double Length { get; set; } = 1000;

        public double Width { get; set; } = 30;

        public RunwaySurface RunwaySurface { get; set; } = RunwaySurface.Asphalt;

        public RunwayNumber PrimaryRunwayNumber
        {
            get { return primaryNumber; }
            set { primaryNumber = value; secondaryNumber = Reciprocal(value); GenerateRunwayID(); }
        }

        public RunwayNumber SecondaryRunwayNumber
        {
            get { return secondaryNumber; }
            set { secondaryNumber = value; GenerateRunwayID(); }
        }

        public RunwayDesignator PrimaryRunwayDesignator
        {
            get { return primaryDesignator; }
            set { primaryDesignator = value; secondaryDesignator = Reciprocal(value); GenerateRunwayID(); }
        }

        public RunwayDesignator SecondaryRunwayDesignator
        {
            get { return secondaryDesignator; }
            set { secondaryDesignator = value; GenerateRunwayID(); }
        }

        public string PrimaryRunwayID { get; private set; }

        public string SecondaryRunwayID { get; private set; }

        /// <summary>Both idents, as "09L/27R".</summary>
        public string RunwayName { get; private set; }

        public YesNo PrimaryTakeoff { get; set; } = YesNo.YES;

        public YesNo PrimaryLanding { get; set; } = YesNo.YES;

        public YesNo SecondaryTakeoff { get; set; } = YesNo.YES;

        public YesNo SecondaryLanding { get; set; } = YesNo.YES;

        /// <summary>A small water runway made to carry an ILS that has no runway of its own.</summary>
        public bool IsOrphanRunway { get; set; }

        /// <summary>The runway is listed with the crosswind runways.</summary>
        public bool CrossWind { get; set; }

        /// <summary>The surface is not drawn by the simulator (only its lights and markings are).</summary>
        public bool Transparent { get; set; }

        public TrafficPattern PrimaryPattern { get; set; }

        public TrafficPattern SecondaryPattern { get; set; }

        /// <summary>The traffic pattern altitude above the runway, in metres.</summary>
        public double PatternAltitude { get; set; }

        public double PrimaryMarkingBias { get; set; }

        public double SecondaryMarkingBias { get; set; }

        public RunwayMarkings Markings { get; set; }

        public RunwayLighting Lighting { get; set; } = new RunwayLighting();

        public ApproachLight PrimaryApproachLights { get; set; }

        public ApproachLight SecondaryApproachLights { get; set; }

        public RunwayExtension PrimaryExtension { get; set; }

        public RunwayExtension SecondaryExtension { get; set; }

        public RunwayExtension PrimaryOffsetThreshold { get; set; }

        public RunwayExtension SecondaryOffsetThreshold { get; set; }

        public Vasi PrimaryLeftVasi { get; set; } = new Vasi();

        public Vasi PrimaryRightVasi { get; set; } = new Vasi();

        public Vasi SecondaryLeftVasi { get; set; } = new Vasi();

        public Vasi SecondaryRightVasi { get; set; } = new Vasi();

        /// <summary>Sets both ends' idents ("09L", "27R") and RunwayName from the numbers and designators.</summary>
        public void GenerateRunwayID()
        {
            PrimaryRunwayID = Ident(primaryNumber, primaryDesignator);
            SecondaryRunwayID = Ident(secondaryNumber, secondaryDesignator);
            RunwayName = PrimaryRunwayID + "/" + SecondaryRunwayID;
        }

        /// <summary>Whether point lies on the runway's paved rectangle.</summary>
        public bool PointOnRunway(FSPoint point)
        {
            return Inside(point, Length / 2, Length / 2);
        }

        /// <summary>Whether point lies on the runway or on one of its extensions.</summary>
        public bool PointOnObject(FSPoint point)
        {
            return Inside(point, Length / 2 + (SecondaryExtension.Active ? SecondaryExtension.Length : 0),
                                 Length / 2 + (PrimaryExtension.Active ? PrimaryExtension.Length : 0));
        }

        /// <summary>The ident of a runway end: the two-digit number or the compass name, then the designator's letter.</summary>
        public static string Ident(RunwayNumber number, RunwayDesignator designator)
        {
            string text = number <= RunwayNumber.RWY36 ? ((int)number).ToString("00") : CompassIdent(number);
            return designator == RunwayDesignator.None || designator == RunwayDesignator.DASH
                ? text : text + designator.ToString().Substring(0, 1);
        }

        public static RunwayNumber Reciprocal(RunwayNumber number)
        {
            if (number == RunwayNumber.None) return number;
            if (number <= RunwayNumber.RWY36) return (RunwayNumber)(((int)number + 17) % 36 + 1);
            return (RunwayNumber)(((int)number - (int)RunwayNumber.North + 4) % 8 + (int)RunwayNumber.North);
        }

        public static RunwayDesignator Reciprocal(RunwayDesignator designator)
        {
            return designator == RunwayDesignator.Left ? RunwayDesignator.Right
                 : designator == RunwayDesignator.Right ? RunwayDesignator.Left : designator;
        }

        private static string CompassIdent(RunwayNumber number)
        {
            return new[] { "N", "NE", "E", "SE", "S", "SW", "W", "NW" }[number - RunwayNumber.North];
        }

        /// <summary>
        /// point within Width/2 of the centre line and no more than ahead metres along the heading
        /// (toward the secondary end) or behind metres back (toward the primary end).
        /// </summary>
        private bool Inside(FSPoint point, double ahead, double behind)
        {
            double x = FSCoordMath.XOffsetBetweenTwoLongitudes(Position, point, CoordMathMethod.KM_PER_DEGREE);
            double y = FSCoordMath.YOffsetBetweenTwoLatitudes(Position, point, CoordMathMethod.KM_PER_DEGREE);
            double h = FSConvert.DegreesToRadians(heading);
            double along = x * Math.Sin(h) + y * Math.Cos(h), across = x * Math.Cos(h) - y * Math.Sin(h);
            return Math.Abs(across) <= Width / 2 && along <= ahead && -along <= behind;
        }
    }

    /// <summary>The paint on a runway; a water runway starts without any.</summary>
    [Serializable]
    public class RunwayMarkings
    {
        public RunwayMarkings(Runway runway)
        {
            bool paved = runway.RunwaySurface != RunwaySurface.Water;
            Edges = Threshold = FixedDistance = Touchdown = Dashes = Ident = paved;
        }

        public bool Edges { get; set; }
        public bool Threshold { get; set; }
        public bool FixedDistance { get; set; }
        public bool Touchdown { get; set; }
        public bool Dashes { get; set; }
        public bool Ident { get; set; }
        public bool Precision { get; set; }
        public bool EdgePavement { get; set; }
        public bool SingleEnd { get; set; }
        public bool PrimaryClosed { get; set; }
        public bool SecondaryClosed { get; set; }
        public bool PrimaryStol { get; set; }
        public bool SecondaryStol { get; set; }
        public bool AlternateThreshold { get; set; }
        public bool AlternateTouchdown { get; set; }
        public bool AlternateFixedDistance { get; set; }
        public bool AlternatePrecision { get; set; }
        public bool LeadingZeroIdent { get; set; }
        public bool NoThresholdEndArrows { get; set; }
    }

    [Serializable]
    public class RunwayLighting
    {
        public RunwayLightType EdgeLights { get; set; }
        public RunwayLightType CenterLights { get; set; }
        public bool CenterRed { get; set; }
    }

    /// <summary>The approach lighting of one runway end.</summary>
    [Serializable]
    public class ApproachLight
    {
        public ApproachLight(RunwayEnd end, Runway runway)
        {
            End = end;
        }

        public RunwayEnd End { get; set; }
        public bool Active { get; set; }
        public ApproachLightType LightType { get; set; }
        public int StrobeCount { get; set; }
        public bool REIL { get; set; }
        public bool Touchdown { get; set; }
        public bool EndLights { get; set; }
    }

    /// <summary>An overrun, blast pad or offset threshold at one end: Length in metres beyond (or inside) that end.</summary>
    [Serializable]
    public class RunwayExtension
    {
        public RunwayExtension(RunwayEnd end)
        {
            End = end;
        }

        public RunwayEnd End { get; set; }
        public RunwayExtensionType ExtensionType { get; set; }
        public bool Active { get; set; }
        public double Length { get; set; }
    }

    /// <summary>One runway end as the editor lists it: its ident, heading and threshold position.</summary>
    public class RunwayData
    {
        public string RunwayID { get; set; }
        public RunwayNumber RunwayNumber { get; set; }
        public RunwayDesignator RunwayDesignator { get; set; }
        public RunwayEnd RunwayEnd { get; set; }
        public double Heading { get; set; }
        public FSDimension Length { get; } = new FSDimension();
        public FSPoint Position { get; set; }
        public Runway Runway { get; set; }
        public bool RunwayClosed { get; set; }
    }
}
