namespace WelnoVex.AirportDesignEditor.UserControls
{
    /// <summary>One editable property of a fault's object, from an issue's "PropertyType~PropertyName" entry.</summary>
    public class FaultPropertyData
    {
        public string PropertyType { get; set; }

        public string PropertyName { get; set; }
    }
}
