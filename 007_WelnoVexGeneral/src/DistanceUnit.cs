/*
 * Lists the length units a distance value can be expressed in.
 */
using System.Windows.Forms;

namespace WelnoVex.General
{
    public enum DistanceUnit
    {
        Millimeters, Centimeters, Meters, Kilometers, Inches, Feet, Yards, Miles, NauticalMiles
    }

}
