/*
 * Maps the parking display switch to one key in the PARKINGDRAWPROPERTIES section of G.Settings;
 * nothing is held here, so every read goes back to the settings.
 */
using System;
using System.ComponentModel;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor.DrawProperties
{
    [Serializable()]
    public class ParkingDrawProperties : SYRITIADrawPropertiesBase
    {
        public ParkingDrawProperties() : base()
        {
            SectionName = "PARKINGDRAWPROPERTIES";
        }

        [Category("Settings"), Description("Show the parking number on the map"), DisplayName("Show Parking Number")]
        public bool ShowParkingNumber
        {
            // The bool overload is used, with true passed as the default.
            get { return G.Settings.GetValue(SectionName, "showParkingNumber", true); }
            set { G.Settings.SetValue(SectionName, "showParkingNumber", value); }
        }
    }
}
