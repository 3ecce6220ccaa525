namespace LanneDex
{
    /// <summary>
    /// Used by the plugin to return the success or failure of its operations
    /// </summary>
    public enum Result
    {
        /// <summary>
        /// Add, Modify and Delete also serve as the action passed with ProcessObject.
        /// </summary>
        Add,
        Modify,
        Delete,
        NoData,
        DrawAirport,
        DrawApproach,
        NoAction,
        Executed,
        UnknownError
    }
}
