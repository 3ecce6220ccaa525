/*
 * ARP drawing options kept in the shared G.Settings store rather than in fields; the constructor
 * sets the section name that every property reads and writes.
 */
using System;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor.DrawProperties
{
    [Serializable()]
    public class ARPDrawProperties : SYRITIADrawPropertiesBase
    {
        public ARPDrawProperties():base()
        {
            SectionName = "ARPDRAWPROPERTIES";
        }


        public bool ShowBoundingRadius
        {
            // The stored key is showTestRadius, not the property name, and it reads true until a
            // value is set.
            get { return (bool)G.Settings.GetValue(SectionName, "showTestRadius", true); }
            set { G.Settings.SetValue(SectionName, "showTestRadius", value); }
        }


    }
}
