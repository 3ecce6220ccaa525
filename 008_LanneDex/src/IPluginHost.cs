namespace LanneDex
{
    using System;
    using WelnoVex.Flightsim.Scenery.SceneryObject;

    /// <summary>
    /// The internal members of the host program accessiable to the plugin
    /// </summary>
    public interface IPluginHost
    {
        /// <summary>
        /// hooks the plugin to various menu and toolbar items
        /// </summary>
        /// <param name="hook">Hooks or unhooks a menu item</param>
        /// <param name="plugin">The plugin which will be doing the hooking. 
        /// IPluginHost implementers will need this to hook the correct
        /// functions</param>
        void Hook(int hook, AvailablePlugin plugin);

        /// <summary>
        /// The available plugin collection to take advantage of its
        /// enumeration
        /// </summary>
        AvailablePlugins AvailablePlugins { get; }

        /// <summary>
        /// Returns the currently selected sceneryobject
        /// </summary>
        SceneryBase SelectedObject { get; }

        /// <summary>
        /// Returns the version number of the host program
        /// </summary>
        /// <returns>version</returns>
        Version Version();
    }
}
