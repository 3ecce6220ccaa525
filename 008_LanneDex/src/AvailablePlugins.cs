namespace LanneDex
{
    using System.Collections.Generic;

    /// <summary>
    /// Maintains a collection of available plugins
    /// seperated from the available plugin type due to concerns
    /// about upcasting and extending common classes
    /// </summary>
    public class AvailablePlugins : List<AvailablePlugin>
    {
    }
}
