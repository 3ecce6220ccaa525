/*
 * Taxi link drawing options for a property grid. Each property maps straight to a key in the
 * TAXIPATHDRAWPROPERTIES section of G.Settings, so a change writes through at once.
 */
using System;
using System.ComponentModel;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor.DrawProperties
{
    /// <summary>The keys are the ones U.GetTaxiLinkDrawProperties reads.</summary>
    [Serializable()]
    public class TaxipathDrawProperties : SYRITIADrawPropertiesBase
    {
        public TaxipathDrawProperties() : base()
        {
            // This is set after the base constructor has run, and every getter and setter below
            // uses it.
            SectionName = "TAXIPATHDRAWPROPERTIES";
        }

        [Category("Settings"), Description("The width of a taxi link's line"), DisplayName("Line Width")]
        public float LineWidth
        {
            // Stored as a double: setting 1.5f writes 1.5, and reading narrows it back to 1.5f;
            // 1.0 is passed as the default.
            get { return (float)G.Settings.GetValue(SectionName, "lineWidth", 1.0); }
            set { G.Settings.SetValue(SectionName, "lineWidth", (double)value); }
        }

        [Category("Settings"), Description("Show the direction arrow on taxi links"), DisplayName("Show Arrow")]
        public bool ShowArrow
        {
            // ShowArrow and ShowSurface are separate keys, and both pass true as the default.
            get { return G.Settings.GetValue(SectionName, "showArrow", true); }
            set { G.Settings.SetValue(SectionName, "showArrow", value); }
        }

        [Category("Settings"), Description("Show the taxiway surface under the links"), DisplayName("Show Surface")]
        public bool ShowSurface
        {
            get { return G.Settings.GetValue(SectionName, "showSurface", true); }
            set { G.Settings.SetValue(SectionName, "showSurface", value); }
        }
    }
}
