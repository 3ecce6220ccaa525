namespace WelnoVex.Flightsim.Enumerations
{
    /// <summary>
    /// Whether an object may be edited: Locked by the user, StockLocked when it comes from the
    /// simulator's own scenery, LockedElevationOnly when only its elevation is fixed; Hidden and
    /// Deleted objects stay in the file but are not shown or compiled.
    /// </summary>
    public enum LockStatus
    {
        Unlocked, Locked, StockLocked, LockedElevationOnly, Hidden, Deleted
    }
}
