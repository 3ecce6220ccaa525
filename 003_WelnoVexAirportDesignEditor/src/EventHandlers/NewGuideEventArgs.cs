/*
 * Carries the location, length and heading of a new guide as plain settable properties.
 */
namespace WelnoVex.AirportDesignEditor.EventHandlers
{
    using Flightsim;
    using Flightsim.Types;

    public class NewGuideEventArgs
    {
        public FSPoint Location { get; set; }
        public FSDimension Length { get; set; }

        public double Heading { get; set; }

    }
}
