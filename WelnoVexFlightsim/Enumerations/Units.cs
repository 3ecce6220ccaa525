namespace WelnoVex.Flightsim.Enumerations
{
    // The units the user picks in the program options; DefinedUnits holds the current choice,
    // and the options store each as its index.

    public enum DimensionUnits { Feet, Meters }

    public enum AltitudeUnits { Feet, Meters }

    public enum DistanceUnits { Meters, Kilometers, Miles, Nautical }

    public enum ParkingUnits { Feet, meters }

    /// <summary>How FSLatitude.Value and FSLongitude.Value print a coordinate.</summary>
    public enum CoordinateUnits { Decimal, DegMin, DegMinSec }
}
