namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>The kind of build that is running.</summary>
    public enum BuildType { Dev }
}
