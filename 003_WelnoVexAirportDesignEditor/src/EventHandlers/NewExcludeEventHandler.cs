using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor.EventHandlers
{
    /// <summary>A rectangle was dragged out on the map: its two corner coordinates, as drawn.</summary>
    public delegate void NewExcludeEventHandler(FSPoint startCoord, FSPoint endCoord);
}
