/*
 * Taxi point diameters stored in G.Settings under TAXIPOINTDRAWPROPERTIES and exposed to a
 * property grid through ComponentModel attributes. Getters fall back to 5.0 or 8.0, setters clamp
 * values to the range 2 to 20 and store them as double.
 */
using System;
using System.ComponentModel;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor.DrawProperties
{
    [Serializable()]
    public class TaxipointDrawProperties : SYRITIADrawPropertiesBase
    {
        public TaxipointDrawProperties() : base()
        {
            SectionName = "TAXIPOINTDRAWPROPERTIES";
        }

        #region Settings

        [Category("Settings"), ReadOnly(false), Description("The diameter of a taxi point when not selected"), DisplayName("Normal Diameter")]
        public float NormalDiameter
        {
            get { return (float)G.Settings.GetValue(SectionName, "normalPointDiameter", 5.0); }
            set
            {
                // Clamping example: 1.5 becomes 2, 25 becomes 20, and 7.5 is kept as it is.
                if (value < 2.0)
                    value = 2f;

                if (value > 20f)
                    value = 20f;

                // Stored as double, the same type as the 5.0 default passed to GetValue.
                G.Settings.SetValue(SectionName, "normalPointDiameter",(double)value);
            }
        }


        [Category("Settings"), ReadOnly(false), Description("The diameter of a taxi point when selected"), DisplayName("Selected Diameter")]
        public float SelectedDiameter
        {
            // Defaults to 8.0, larger than the 5.0 unselected default.
            get { return (float)G.Settings.GetValue(SectionName, "selectedPointDiameter", 8.0); }
            set
            {
                if (value < 2.0)
                    value = 2f;

                if (value > 20f)
                    value = 20f;

                G.Settings.SetValue(SectionName, "selectedPointDiameter",(double)value);
            }
        }

        #endregion
    }
}
