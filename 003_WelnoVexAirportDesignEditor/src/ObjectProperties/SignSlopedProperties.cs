namespace WelnoVex.AirportDesignEditor.ObjectProperties
{
    /// <summary>The altitude, bank and pitch of a sloped taxiway sign, as the properties dialog edits them.</summary>
    public class SignSlopedProperties
    {
        public double Altitude { get; set; }
        public bool AltitudeIsAgl { get; set; }
        public double Bank { get; set; }
        public bool ClampBank { get; set; }
        public double Pitch { get; set; }
        public bool ClampPitch { get; set; }
    }
}
