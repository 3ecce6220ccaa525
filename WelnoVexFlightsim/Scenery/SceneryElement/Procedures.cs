using System;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.Flightsim.Scenery.SceneryElement
{
    /// <summary>
    /// One leg of an approach (Type FinalLeg or MissedLeg) or of a transition (Type Leg). The
    /// legs are the items of their approach or transition and are flown in the order they stand.
    /// </summary>
    [Serializable]
    public partial class Leg : SceneryBase
    {
        public Leg() : this(SceneryObjectType.FinalLeg) { }

        public Leg(SceneryObjectType type)
        {
            Type = type;
        }

        public LegType LegType { get; set; } = LegType.TF;

        public FixType FixType { get; set; } = FixType.TerminalWaypoint;

        public string FixIdent { get; set; } = string.Empty;

        public string Region { get; set; } = string.Empty;

        public FixType RecommendedType { get; set; } = FixType.None;

        public string RecommendedIdent { get; set; } = string.Empty;

        public string RecommendedRegion { get; set; } = string.Empty;

        public bool FlyOver { get; set; }

        public TurnDirection TurnDirection { get; set; } = TurnDirection.N;

        /// <summary>Course in degrees, magnetic unless CourseType says true.</summary>
        public double Course { get; set; }

        public CourseType CourseType { get; set; } = CourseType.Magnetic;

        /// <summary>Bearing (Theta) and distance (Rho) from the recommended fix.</summary>
        public double Theta { get; set; }

        public double Rho { get; set; }

        public LegBasis LegBasis { get; set; } = LegBasis.DISTANCE;

        /// <summary>The leg's length: Time in minutes or Distance, as LegBasis says.</summary>
        public double Time { get; set; }

        public double Distance { get; set; }

        public AltitudeDescriptor AltitudeDescriptor { get; set; } = AltitudeDescriptor.None;

        public double Altitude1 { get; set; }

        public double Altitude2 { get; set; }
    }

    /// <summary>A DME arc of a transition: flown at Distance from the DME Ident, to Radial.</summary>
    [Serializable]
    public class DMEArc : Leg
    {
        public DMEArc() : base(SceneryObjectType.DmeArc)
        {
            LegType = LegType.AF;
        }

        public string Ident { get; set; } = string.Empty;

        public double Radial { get; set; }
    }

    /// <summary>A transition to an approach: its legs (and DME arcs) are its items, in order.</summary>
    [Serializable]
    public partial class Transition : SceneryBase
    {
        public Transition()
        {
            Type = SceneryObjectType.Transition;
        }

        public TransitionType TransitionType { get; set; } = TransitionType.FULL;

        public FixType FixType { get; set; } = FixType.TerminalWaypoint;

        public string FixIdent { get; set; } = string.Empty;

        public string Region { get; set; } = string.Empty;
    }
}
