using System;

namespace WelnoVex.Flightsim.Helpers
{
    /// <summary>Conversions between the forms the model and the maths use.</summary>
    public static class FSConvert
    {
        public static double DegreesToRadians(double degrees)
        {
            return degrees * Math.PI / 180.0;
        }

        /// <summary>A GUID in the older text form: its 32 hex digits without braces or dashes.</summary>
        public static string ConvertNewGuid2Old(string guid)
        {
            return new Guid(guid).ToString("N").ToUpperInvariant();
        }
    }
}
