/*
 * Declares the handler signature for airport selection, receiving a sender and
 * AirportSelectedEventArgs.
 */
using System.Windows.Forms;
using WelnoVex.Flightsim.Scenery;

using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor
{
  public delegate void AirportSelectedHandler(object sender, AirportSelectedEventArgs e);
}
