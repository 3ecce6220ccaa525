namespace WelnoVex.Flightsim.Enumerations
{
    /// <summary>
    /// How FSCoordMath turns coordinates into metres: KM_PER_DEGREE uses a fixed length per
    /// degree of latitude and per degree of longitude at the equator (scaled by the cosine of the
    /// latitude), the same figures the map's mouse handlers use.
    /// </summary>
    public enum CoordMathMethod
    {
        KM_PER_DEGREE
    }
}
