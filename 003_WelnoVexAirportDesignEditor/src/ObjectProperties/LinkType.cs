namespace WelnoVex.AirportDesignEditor.ObjectProperties
{
    /// <summary>The groups of taxi path types that share their last used settings: taxi and closed, apron paths and parking, runway, vehicle.</summary>
    public enum LinkType
    {
        TC,
        AP,
        R,
        V
    }
}
