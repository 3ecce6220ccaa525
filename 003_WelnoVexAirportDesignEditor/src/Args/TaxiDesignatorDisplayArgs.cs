/*
 * Value-type holder for taxi designator display settings, so assigning it copies all three values.
 */
using WelnoVex.AirportDesignEditor.Enumerations;

namespace WelnoVex.AirportDesignEditor.Args
{
    public struct TaxiDesignatorDisplayArgs
    {
        public bool Enabled { get; set; }
        public TaxiDesignatorDisplayOption DisplayOption { get; set; }
        public int DesignatorSelectorIndex { get; set; }
    }
}
