/*
 * Presents a plugin to the host editor that opens a compile dialog for a scenery file. The
 * constructor fills in the plugin's descriptive properties and builds its menu entry.
 * CheckHostVersion lets the host test itself against the minimum version held in HostVersion.
 * Execute keeps the scenery file it is handed, shows a modal dialog built on it, and returns a
 * result. The remaining members are plain properties over the private fields below.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using LanneDex;
using AMS.Profile;

namespace WelnoVex.AirportDesignEditor.Plugins
{
    public class ExtendedCompile : IPlugin
    {
        /// <summary>
        /// Backing fields for the properties below; the constructor gives each of them a value
        /// except m_SceneryFile, which stays null until Execute runs.
        /// </summary>
        private Guid m_UID;
        private IPluginHost m_Host;
        private string m_Name;
        private string m_Description;
        private string m_Author;
        private bool m_Silent;
        private bool m_RequiresProKey;
        private string m_Version;
        private string m_HostVersion;
        private WelnoVex.Flightsim.Scenery.SceneryFile.SceneryFile m_SceneryFile;
        private List<PluginMenuItem> m_Menu;
        private FSVersionsSupported m_VersionsSupported;

        #region IPlugin Members
        public event ProcessObjectDelegate ProcessObject;

        public ExtendedCompile()
        { 
            this.GUID = new Guid("{A7510065-07F0-4A5B-B7E1-C2C39ABA0091}");
            this.Host = null;
            this.Name = "Extended Compile";
            this.Description = "Extends the options for compiling airports including splitting by different element types";
            this.Author = "WelnoVex Software";
            // Taken from the executing assembly's version, so the reported plugin version follows
            // the built assembly.
            this.Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
            this.VersionsSupported = FSVersionsSupported.FSX;
            // CheckHostVersion parses this as exactly three dot-separated integers; fewer parts,
            // or non-numeric parts, make that method throw.
            this.HostVersion = "1.47.11";
            this.Silent = false;
            this.RequiresProKey = false;

            // buildMenu copies this.Name into the menu item, so Name must be assigned before this
            // call, or the item's name would be null.
            this.Menu = this.buildMenu();

        }

        /// <summary>
        /// Returns a list holding one menu item, named after the plugin and placed in the host's
        /// plugin menu.
        /// </summary>
        private List<PluginMenuItem> buildMenu()
        {
            List<PluginMenuItem> retVal = new List<PluginMenuItem>();

            PluginMenuItem tmp = new PluginMenuItem();
            tmp.Name = this.Name;
            tmp.HostLocation = MenuLocation.Plugin;

            tmp.Index = 14;
            retVal.Add(tmp);

            return retVal;
        }

        public void Initialize()
        {
          
        }

        public bool CheckRegistered()
        {
           return true;
             
        }

        /// <summary>
        /// Packs major, minor and build into one integer (major*10000 + minor*100 + build) and
        /// compares the two packed values; the revision is ignored. For example, a required 1.47.11
        /// gives 14711 and a host of 1.48.0 gives 14800, so the check passes. The ordering is exact
        /// only while minor and build stay below 100.
        /// </summary>
        public bool CheckHostVersion(Version hostVersion)
        {
            string[] requiredVer =  this.HostVersion.Split('.');
            int checkVer = int.Parse(requiredVer[0]) * 10000 + int.Parse(requiredVer[1]) * 100 + int.Parse(requiredVer[2]); 
            // A Version built from only two parts has a Build of -1, which lowers the packed value
            // by one.
            int hostVer =  hostVersion.Major * 10000 + hostVersion.Minor * 100 + hostVersion.Build;

            return (hostVer >= checkVer); 

        }
       
        public void Dispose()
        {
            
        }

        /// <summary>
        /// The function argument is not read. The scenery file is stored in SceneryFile before the
        /// dialog is built, so the property holds the last file passed in.
        /// </summary>
        public ReturnArgs Execute(string function, WelnoVex.Flightsim.Scenery.SceneryFile.SceneryFile sceneryFile)
        {
            this.SceneryFile = sceneryFile;
            // The global:: prefix is needed because this class's own name, ExtendedCompile, would
            // otherwise hide the root-level ExtendedCompile namespace that holds the form.
            // ShowDialog blocks until the user closes the dialog.
            var extendedCompileForm = new global::ExtendedCompile.ExtendedCompileForm(SceneryFile);
            extendedCompileForm.ShowDialog();

            ReturnArgs retVal = new ReturnArgs();
            // Always reports NoAction, whatever the dialog did, so the host is not told that the
            // scenery file was modified.
            retVal.ReturnCode = Result.NoAction;
            retVal.ReturnDescription = string.Empty; ;

            
            return retVal;
        }

        public Guid GUID
        {
            get
            {
                return this.m_UID;
            }
            set
            {
                this.m_UID = value;
            }
            
        }
        

        public IPluginHost Host
        {
            get
            {
                return this.m_Host;
            }
            set
            {
                this.m_Host = value;
            }
        }


        public string Name
        {
            get
            {
                return this.m_Name;
            }
            set
            {
                this.m_Name = value;
            }

        }

        public string Description
        {
            get
            {
                return this.m_Description;
            }
            set
            {
                this.m_Description = value;
            }
        }

        public string Author
        {
            get
            {
                return this.m_Author;
            }
            set
            {
                this.m_Author = value;
            }
        }

        public bool Silent
        {
            get
            {
                return this.m_Silent;
            }
            set
            {
                this.m_Silent = value;
            }
        }

        public bool RequiresProKey
        {
            get
            {
                return this.m_RequiresProKey;
            }
            set
            {
                this.m_RequiresProKey = value;
            }
        }

        public string Version
        {
            get
            {
                return this.m_Version;
            }
            set
            {
                this.m_Version = value;
            }

        }

        public string HostVersion
        {
            get
            {
                return this.m_HostVersion;
            }
            set
            {
                this.m_HostVersion = value;
            }

        }


      

        /// <summary>
        /// Assigned only by Execute; it stays null until the first call.
        /// </summary>
        public WelnoVex.Flightsim.Scenery.SceneryFile.SceneryFile SceneryFile
        {
            get
            {
                return this.m_SceneryFile;
            }
            set
            {
                this.m_SceneryFile = value;
            }
        }

      
        public List<PluginMenuItem> Menu
        {
            get
            {
                return this.m_Menu;
            }
            set
            {
                this.m_Menu = value;
            }

        }

        public FSVersionsSupported VersionsSupported
        {
            get
            {
                return this.m_VersionsSupported;
            }
            set
            {
                this.m_VersionsSupported = value;
            }

        }

        #endregion


    }
}
