namespace WelnoVex.Flightsim.Enumerations
{
    // Enumerations of the navaids, approaches and placed objects.

    /// <summary>How much scenery density the user needs for the object to show.</summary>
    public enum ImageComplexity { VeryLow, Low, Normal, High, VeryHigh }

    /// <summary>A VOR's class; NAV is the localizer of an ILS.</summary>
    public enum VorType { TERMINAL = 1, LOW = 2, HIGH = 3, NAV = 4, VOT = 5 }

    public enum NdbType { COMPASS_POINT, MH, H, HH }

    public enum MarkerType { INNER, MIDDLE, OUTER, BACKCOURSE }

    public enum WaypointType { NAMED, UNNAMED, VOR, NDB, OFF_ROUTE, IAF, FAF }

    /// <summary>What an approach or leg fix is.</summary>
    public enum FixType { None, EnrouteVor, EnrouteNdb, TerminalNdb, EnrouteWaypoint, TerminalWaypoint, LandingRunway, LandingVor, LandingNdb }

    /// <summary>The ARINC 424 path and terminator of a leg.</summary>
    public enum LegType { AF, CA, CD, CF, CI, CR, DF, FA, FC, FD, FM, HA, HF, HM, IF, PI, RF, TF, VA, VD, VI, VM, VR, AC, AR, FT, HT, PT, TA, VT }

    /// <summary>Whether a leg's length is a time or a distance.</summary>
    public enum LegBasis { DISTANCE, TIME }

    public enum HelperShapeType { Rectangle, Square, Circle, Ellipse, Arc, EllipticalArc, Triangle, RegularPolygon }

    /// <summary>Where a library object's model comes from.</summary>
    public enum LibraryObjectType { Default, Stock, StockObject, Common, KnownLibrary, UnknownLibrary, UserModel, UserFacility }
}

namespace WelnoVex.Flightsim.Enumerations
{
    public enum ApproachType { GPS, ILS, LDA, LOCALIZER, LOCALIZER_BACKCOURSE, NDB, NDBDME, RNAV, SDF, VOR, VORDME }

    public enum TransitionType { FULL, DME }

    /// <summary>The turn a leg starts with: none, left, right or either.</summary>
    public enum TurnDirection { N, L, R, E }

    public enum CourseType { Magnetic, True }

    /// <summary>How a leg's altitudes apply: at, at or above (Plus), at or below (Minus), between...</summary>
    public enum AltitudeDescriptor { None, A, Plus, Minus, B, C, G, H, I, J, V, X, Y }
}

namespace WelnoVex.Flightsim.Enumerations
{
    public enum FuelAvailability { UNKNOWN, YES, NO, PRIOR_REQUEST }
}

namespace WelnoVex.Flightsim.Enumerations
{
    /// <summary>What a scenery file is read or written as.</summary>
    public enum FileType { Bgl, FSX, Xml }

    /// <summary>How much of a BGL file Decompile reads: everything, or without the files it includes.</summary>
    public enum DecompileType { Full, NoIncludes }

    /// <summary>The BGL record ids of the navaid records.</summary>
    public enum FsAirRecord { Vor = 0x13, Ndb = 0x17, Marker = 0x18, Waypoint = 0x22, Tacan = 0xA0 }
}

namespace WelnoVex.Flightsim.Enumerations
{
    public enum BeaconType { CIVILIAN, MILITARY }

    public enum BeaconBaseType { AIRPORT, SEA_BASE, HELIPORT }
}
