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
    }
}
