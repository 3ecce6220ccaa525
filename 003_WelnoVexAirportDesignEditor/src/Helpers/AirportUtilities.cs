/*
 * Applies a new airport altitude in meters. It takes the difference from the current airport
 * altitude, stores that difference and the new altitude in the environment settings, and shifts
 * runways, starts and helipads by the difference. A runway's VOR navaids also move, along with the
 * DME and glideslope attached to each one. Other item types keep their altitudes.
 */
using System;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Helpers;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>
    ///     Static utility class
    /// </summary>
    public static class AirportUtilities
    {
        /// <summary>
        ///     Manage global environment when the airport altitude is changed
        /// </summary>
        /// <param name="altitude">
        ///     Altitude in meters
        /// </param>
        public static void ChangeAirportAltitude(double altitude)
        {
            // Set delta, airport and environment settings

            SYRITIAEnvironment.AltitudeDelta = altitude - FSEnvironment.CurrentAirport.Altitude;
            // The delta above has to be computed before the airport altitude is overwritten on the
            // next line. For example, going from 100 m to 130 m gives a delta of 30.
            SYRITIAEnvironment.AirportAltitude = altitude;
            FSEnvironment.CurrentAirport.Altitude = altitude;

            // Update all runways, starts and helipads

            for (int i = 0, t = FSEnvironment.CurrentAirport.Items.Count; i < t; i++)
            {
                SceneryBase objsb = FSEnvironment.CurrentAirport.Items[i];
                switch (objsb.Type)
                {
                    case SceneryObjectType.Runway:
                        AirportRecord.Runway objrunway = (AirportRecord.Runway)objsb;
                        // Items are shifted by the delta rather than set to the new altitude, so
                        // each keeps its height relative to the airport. A runway at 102 m with a
                        // delta of 30 ends up at 132 m.
                        objrunway.Altitude += SYRITIAEnvironment.AltitudeDelta;
                        // Update all VORs with their DME and glideslope
                        for (int j = 0, w = objrunway.Items.Count; j < w; j++)
                        {
                            SceneryBase navaid = objrunway.Items[j];
                            // Only VOR items under a runway are shifted; any other navaid type
                            // there keeps its altitude.
                            if (navaid.Type == SceneryObjectType.Vor)
                            {
                                Vor objvor = (Vor)navaid;
                                objvor.Altitude += SYRITIAEnvironment.AltitudeDelta;
                                // The DME and glideslope are optional on a VOR, so each is shifted
                                // only when present.
                                if (objvor.Dme != null)
                                {
                                    objvor.Dme.Altitude += SYRITIAEnvironment.AltitudeDelta;
                                }

                                if (objvor.Glideslope != null)
                                {
                                    objvor.Glideslope.Altitude += SYRITIAEnvironment.AltitudeDelta;
                                }
                            }
                        }

                        break;
                    // Starts and helipads have no child items, so only their own altitude moves.
                    case SceneryObjectType.Start:
                        AirportRecord.Start objstart = (AirportRecord.Start)objsb;
                        objstart.Altitude += SYRITIAEnvironment.AltitudeDelta;
                        break;
                    case SceneryObjectType.Helipad:
                        AirportRecord.Helipad objhelipad = (AirportRecord.Helipad)objsb;
                        objhelipad.Altitude += SYRITIAEnvironment.AltitudeDelta;
                        break;
                }
            }
        }
    }
}
