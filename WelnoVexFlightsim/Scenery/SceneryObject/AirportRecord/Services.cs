/*
 * Airport frequency and fuel records: each constructor stamps its SceneryObjectType, and the XML
 * writer turns them into Com and Services elements inside the Airport element.
 */
using System;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord
{
    /// <summary>The kinds of airport radio frequency (the compiler's Com types).</summary>
    public enum ComType
    {
        APPROACH, ASOS, ATIS, AWOS, CENTER, CLEARANCE, CLEARANCE_PRE_TAXI, CTAF, DEPARTURE, FSS, GROUND,
        MULTICOM, REMOTE_CLEARANCE_DELIVERY, TOWER, UNICOM
    }

    /// <summary>One of the airport's radio frequencies.</summary>
    [Serializable]
    public partial class Com : SceneryObject
    {
        public Com()
        {
            Type = SceneryObjectType.Com;
            // Starts empty rather than null, so the Com element always gets a name attribute; the
            // element builder drops only null values.
            ComName = string.Empty;
        }

        /// <summary>
        /// Written as the member name in upper case, which is how these members are already
        /// spelled.
        /// </summary>
        public ComType ComType { get; set; }

        public string ComName { get; set; }

        /// <summary>The ICAO of the airport the frequency belongs to.</summary>
        public string Airport { get; set; }

        /// <summary>In MHz.</summary>
        public double Frequency { get; set; }
    }

    /// <summary>The fuels the airport offers.</summary>
    [Serializable]
    public partial class Services : SceneryObject
    {
        public Services()
        {
            Type = SceneryObjectType.Services;
        }

        /// <summary>
        /// The XML writer finds every FuelAvailability property by reflection and takes the fuel
        /// type from the property's name, with the AV prefix cut and leading zeros trimmed (AV073
        /// becomes "73", AV100 "100"). Renaming a property therefore changes the output. Values
        /// left at UNKNOWN are not written.
        /// </summary>
        public FuelAvailability AV073 { get; set; }
        public FuelAvailability AV087 { get; set; }
        public FuelAvailability AV100 { get; set; }
        public FuelAvailability AV130 { get; set; }
        public FuelAvailability AV145 { get; set; }
        public FuelAvailability MOGAS { get; set; }
        public FuelAvailability JET { get; set; }
        public FuelAvailability JETA { get; set; }
        public FuelAvailability JETA1 { get; set; }
        public FuelAvailability JETAP { get; set; }
        public FuelAvailability JETB { get; set; }
        public FuelAvailability JET4 { get; set; }
        public FuelAvailability JET5 { get; set; }
    }
}
