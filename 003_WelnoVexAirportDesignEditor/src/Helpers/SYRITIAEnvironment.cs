using System.Collections.Generic;
using AMS.Profile;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>
    /// State of the running editor that the shapes and dialogs share: the program-wide settings,
    /// the design mode and values taken from the open airport.
    /// </summary>
    public static class SYRITIAEnvironment
    {
        static SYRITIAEnvironment()
        {
            DesignMode = SYRITIADesignMode.Airport;
            SignDataList = new Dictionary<string, FSSignData>();
            Wingspan = 36F;
        }

        /// <summary>Settings that hold for every version folder (the updater's among them).</summary>
        public static Ini GlobalSettings { get; set; }

        public static SYRITIADesignMode DesignMode { get; set; }

        public static float RotateAngle { get; set; }

        public static double AirportMagVar { get; set; }

        public static double AirportAltitude { get; set; }

        /// <summary>The change of the airport's altitude that objects are moved by.</summary>
        public static double AltitudeDelta { get; set; }

        /// <summary>Whether a running simulator is connected.</summary>
        public static bool Connected { get; set; }

        public static bool ShowOptionalLegProperties { get; set; }

        /// <summary>Wingspan in metres of the aircraft drawn on the map.</summary>
        public static float Wingspan { get; set; }

        public static Dictionary<string, FSSignData> SignDataList { get; private set; }

        /// <summary>The stock airports, as FSGlobal keeps them by ICAO.</summary>
        public static IEnumerable<FSNameRecord> StockAirportList
        {
            get { return FSGlobal.StockAirportList.Values; }
        }
    }
}
