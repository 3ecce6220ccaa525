/*
 * Declares a callback type that receives one new scenery object.
 */
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor.ObjectProperties
{
    public delegate void AddLibrartObjectHandler(SceneryObject newLibraryObject);
}
