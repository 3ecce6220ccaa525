namespace LanneDex
{
    using System.Collections.Generic;
    using System;
    using WelnoVex.Flightsim.Scenery.SceneryFile;

    /// <summary>
    /// Defines the public accessible members which all Plugins will implement
    /// </summary>
    public interface IPlugin
    {
        event ProcessObjectDelegate ProcessObject;

        /// <summary>
        /// A unique GUID for the plugin. The host program uses this to uniquely identify each
        /// plugin as there may be multiple instances of the same plugin DLL
        /// </summary>
        Guid GUID { get; set; }

        /// <summary>
        /// A reference to the host program
        /// </summary>
        IPluginHost Host { get; set; }

        /// <summary>
        /// The name of the plugin
        /// </summary>
        string Name { get; set; }

        /// <summary>
        /// A brief description of the plugin
        /// </summary>
        string Description { get; set; }

        /// <summary>
        /// The author of the plugin
        /// </summary>
        string Author { get; set; }

        /// <summary>
        /// The version of the plugin
        /// </summary>
        string Version { get; set; }

        /// <summary>
        /// A string detailing the minimum version of Syritia that supports this plugin
        /// i.e. uses all the necessary functions within the IPluginHost interface
        /// </summary>
        string HostVersion { get; set; }

        /// <summary>
        /// Flag to enable or disable feedback to the user from the plugin e.g.
        /// plugins for automatically drawing airports around a runway could be 
        /// made silent causing only error conditions to be reported
        /// </summary>
        bool Silent { get; set; }

        /// <summary>
        /// Flag to indicate if this plugin requires that the host must be licensed
        /// to use it
        /// </summary>
        bool RequiresProKey { get; set; }

        /// <summary>
        /// The current sceneryfile. The host application will set this property
        /// immediately prior to calling the Execute methods
        /// </summary>
        SceneryFile SceneryFile { get; set; }

        /// <summary>
        /// Returns a list of PluginMenuitems which will be added to the appropriate part
        /// of the host menu
        /// </summary>
        List<PluginMenuItem> Menu { get; set; }

        /// <summary>
        /// A value from the enumeration which defines which version of the FS product
        /// this plugin handles
        /// </summary>
        FSVersionsSupported VersionsSupported { get; set; }

        /// <summary>
        /// Called when a plugin is loaded after it has been checked for registration and 
        /// compatibility
        /// </summary>
        void Initialize();

        /// <summary>
        /// Called after Initialize(), the Plugin should check its registration details and return true
        /// if registration succeeded
        /// The host will disable menu items, toolbar buttons.... based upon this value so in the event of failure
        /// the user will not be able to access functions of the plugin.
        ///
        /// the main intent behind this method is to allow the plugin to check that the user is running a registered 
        /// copy of the main host, if they are not, then the plugin should disable itself.
        /// If registration is not required then the method should return true
        /// </summary>
        /// <returns>True if the registration details are accepted or if no registration is required, false otherwise</returns>
        bool CheckRegistered();

        /// <summary>
        /// Called after CheckRegistered() - only called if CheckRegistered returned true
        /// giving the plugin a chance to check the version of the host program and thus 
        /// whether it can use the plugin
        /// the plugin should disable itself if the version is not correct and return true 
        /// only if the service is supported
        /// </summary>
        /// <param name="hostVersion">The host program version numbers as returned by Version() in
        /// the IPluginHost interface</param>
        /// <returns>True if the host version is supported by the plugin</returns>
        bool CheckHostVersion(Version hostVersion);

        /// <summary>
        /// Called when a plugin has been disabled by the host program
        /// disables any menu items etc. then calls base.Dispose()
        /// </summary>
        void Dispose();

        /// <summary>
        /// Called when the host program requires the plugin to perform a function
        /// </summary>
        /// <param name="function">The function that will be performed e.g. draw Airport</param>
        /// <param name="sceneryFile">A reference to the current scenery file</param>
        /// <returns></returns>
        ReturnArgs Execute(string function, SceneryFile sceneryFile);
    }
}
