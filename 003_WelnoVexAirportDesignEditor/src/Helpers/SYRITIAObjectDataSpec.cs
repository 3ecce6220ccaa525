namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>A library object offered by name, such as a fence profile; Guid is its text form.</summary>
    public class SYRITIAObjectDataSpec
    {
        public string Name { get; set; }
        public string Guid { get; set; }

        public override string ToString()
        {
            return Name;
        }
    }
}
