/*
 * Shows library-object drawing options in a property grid. Each property reads and writes its own
 * key under the LIBRARYOBJECTDRAWPROPERTIES section of G.Settings, and this class keeps no field
 * of its own.
 */
using System;
using System.ComponentModel;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor.DrawProperties
{
    [Serializable()]
    public class LibraryObjectDrawProperties : SYRITIADrawPropertiesBase
    {
        public LibraryObjectDrawProperties() : base()
        {
            SectionName = "LIBRARYOBJECTDRAWPROPERTIES";
        }

        [Category("Settings"), Description("The diameter of the halo round a selected library object"), DisplayName("Halo Diameter")]
        public float HaloDiameter
        {
            // The value is written as a double and narrowed to float on read; 10.0 is passed as
            // the default.
            get { return (float)G.Settings.GetValue(SectionName, "haloDiameter", 10.0); }
            set { G.Settings.SetValue(SectionName, "haloDiameter", (double)value); }
        }

        [Category("Settings"), Description("Library objects with a smaller footprint are drawn as a halo"), DisplayName("Minimum Area")]
        public double MinimumArea
        {
            // Unlike HaloDiameter, this key stays a double both ways.
            get { return G.Settings.GetValue(SectionName, "minimumArea", 25.0); }
            set { G.Settings.SetValue(SectionName, "minimumArea", value); }
        }
    }
}
