namespace LanneDex
{
    /// <summary>
    /// Enumertations defining the main locations of a menu item within the FSD screen
    /// used to save the location of menu items defined in a plugin if not explicitly set
    /// </summary>
    public enum MenuLocation
    {
        /// <summary>
        /// None is the last value, so it can mark items with no menu location.
        /// </summary>
        Main, File, Edit, View, Lock, Lists, Tools, Settings, Help, Plugin, None
    }
}
