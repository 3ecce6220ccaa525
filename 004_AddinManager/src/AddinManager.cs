using System;
using System.Collections.Generic;
using System.Reflection;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using LanneDex;

namespace AddinManager
{
	/// <summary>
	/// Addin Manager
	/// </summary>
	public class AddinManager: IPlugin
	{
		public event ProcessObjectDelegate ProcessObject;

		#region Constructor
        /// <summary>
        /// Constructor for the Plugin Interface, sets the basic values.
        /// </summary>
		public AddinManager()
		{
			// A fixed literal keeps the same identity for every instance and build; calling
			// Guid.NewGuid() here would give a new value each time.
			this.GUID = new Guid("{5FFFD0E5-17D5-41be-B596-B4CF78725845}");
			this.Host = null;
			this.Name = "Available Add-ins";
			this.Description = "Displays List of Loaded Add-ins ";
			this.Author = "Example Software";
			this.Version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
			this.VersionsSupported = FSVersionsSupported.Both;
			this.HostVersion = "1.47.11";
			this.Silent = false;
			this.RequiresProKey = false;
			// buildMenu copies this.Name into the menu item, so it must run after Name is set;
			// moved earlier, the entry would get a null name.
			this.Menu = this.buildMenu();
		}

		/// <summary>
		/// Builds a new list on each call with a single File menu entry captioned with the plugin
		/// name.
		/// </summary>
		private List<PluginMenuItem> buildMenu()
		{
			List<PluginMenuItem> mitems = new List<PluginMenuItem>();

			PluginMenuItem mitem = new PluginMenuItem {Name = this.Name, HostLocation = MenuLocation.File, Index = -1};
			mitems.Add(mitem);

			return mitems;
		}
		#endregion

		#region Interface
        /// <summary>
        /// Free for all
        /// </summary>
		public void Initialize()
		{
		}

        /// <summary>
        /// Always free
        /// </summary>
        /// <returns></returns>
		public bool CheckRegistered()
		{
			return false;
		}

        /// <summary>
        /// Compatible with all versions
        /// </summary>
        /// <param name="hostVersion"></param>
        /// <returns></returns>
		public bool CheckHostVersion(Version hostVersion)
		{
			// The argument is never read, so any host version, even null, is accepted.
			return true;
		}

        /// <summary>
        /// Nothing to dispose
        /// </summary>
		public void Dispose()
		{
		}

	    /// <summary>
	    /// empty implementation, does not modify scenery files.
	    /// </summary>
	    /// <param name="function"></param>
	    /// <param name="sceneryFile"></param>
	    /// <returns></returns>
	    public ReturnArgs Execute(string function, SceneryFile sceneryFile)
	    {
	        // Reports success without reading either argument, so a null function or scenery file
	        // gives the same result.
	        return new ReturnArgs
	        {
	            ReturnCode = Result.Executed,
	            ReturnDescription = string.Empty
	        };
	    }

		#endregion

		#region Properties
        /// <summary>
        /// Unique Guid
        /// </summary>
		public Guid GUID { get; set; }

        /// <summary>
        /// Reference to calling application.
        /// </summary>
		public IPluginHost Host { get; set; }

        /// <summary>
        /// Name of the Plugin
        /// </summary>
		public string Name { get; set; }

        /// <summary>
        /// Brief description of the Plugin
        /// </summary>
		public string Description { get; set; }

        /// <summary>
        /// Author, duh!
        /// </summary>
		public string Author { get; set; }

        /// <summary>
        /// Version of the Plugin
        /// </summary>
		public string Version { get; set; }

        /// <summary>
        /// Version of the Host application that this Plugin is compatible with.
        /// </summary>
		public string HostVersion { get; set; }

        /// <summary>
        /// Scenery file if the Plugin was called from either the ShowTobject or Preview
        /// </summary>
		public SceneryFile SceneryFile { get; set; }

        /// <summary>
        /// If true, the Plugin has nothing to display (GUI)
        /// </summary>
		public bool Silent { get; set; }

        /// <summary>
        /// Is Proof of Purchase needed?
        /// </summary>
		public bool RequiresProKey { get; set; }

        /// <summary>
        /// Ignore, standard interface
        /// </summary>
		public MenuLocation MenuLocation { get; set; }

        /// <summary>
        /// Menu items available when Plugin first loaded.
        /// </summary>
		public List<PluginMenuItem> Menu { get; set; }

        /// <summary>
        /// FSX or FS9 or ALL
        /// </summary>
		public FSVersionsSupported VersionsSupported { get; set; }
		#endregion

	}
}
