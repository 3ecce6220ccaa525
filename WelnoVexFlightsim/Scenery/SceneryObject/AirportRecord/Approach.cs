using System;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord
{
    /// <summary>
    /// An instrument approach of an airport: its items are its final legs, missed approach legs
    /// and transitions (SceneryElement.Leg, SceneryElement.Transition), in the order flown.
    /// </summary>
    [Serializable]
    public partial class Approach : SceneryBase
    {
        public Approach()
        {
            Type = SceneryObjectType.Approach;
        }

        public ApproachType ApproachType { get; set; } = ApproachType.ILS;

        /// <summary>The runway the approach leads to.</summary>
        public RunwayNumber RunwayNumber { get; set; }

        public RunwayDesignator RunwayDesignator { get; set; } = RunwayDesignator.None;

        public string Suffix { get; set; } = string.Empty;

        public bool GpsOverlay { get; set; }

        /// <summary>The final approach fix.</summary>
        public FixType FixType { get; set; } = FixType.TerminalWaypoint;

        public string FixIdent { get; set; } = string.Empty;

        public string Region { get; set; } = string.Empty;

        public double ApproachAltitude { get; set; }

        public double MissedAltitude { get; set; }

        public double Heading { get; set; }

        public double RunwayHeading { get; set; }

        public TurnDirection MapTurnDirection { get; set; } = TurnDirection.N;
    }
}
