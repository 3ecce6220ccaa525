/*
 * Plugin entry point that describes itself to the host through IPlugin properties and, when
 * executed, opens a modal statistics form for the given scenery file. The constructor fills the
 * descriptive properties and then builds the single Help menu entry from Name, so Name has to be
 * set before buildMenu runs. CheckHostVersion compares the host's version against the HostVersion
 * string. Execute stores the file, returns NoData when it is null, and otherwise shows the form
 * and returns NoAction. The ProcessObject event keeps its handlers in _processObject through a
 * lock-free add and remove.
 */
using System;
using System.Collections.Generic;


using System.Windows.Forms;
using LanneDex;
using WelnoVex.Flightsim.Scenery.SceneryFile;

namespace WelnoVex.AirportDesignEditor.Plugins
{
    public class ShowProjectStatistics : IPlugin
    {
        /// <summary>
        /// Backing field for the ProcessObject event; it is null until a handler is attached.
        /// </summary>
        private ProcessObjectDelegate _processObject;
        private Guid _guid;
        private IPluginHost _pluginHost;
        private string _name;
        private string _description;
        private string _author;
        private bool _silent;
        private bool _requiresProKey;

        /// <summary>
        /// Minimum host version as dotted text with at least three numeric parts; CheckHostVersion
        /// parses it on every call.
        /// </summary>
        private string _version;
        private string _hostVersion;
        private SceneryFile _sceneryFile;
        private List<PluginMenuItem> _menu;
        private FSVersionsSupported _fsVersions;

        #region Constructors

        public ShowProjectStatistics()
        {
            this.GUID = new Guid("{40C1634D-33C3-43a5-A731-7B10106E8465}");
            this.Host = null;
            this.Name = "Project Statistics";
            this.Description = "Display statistics for the current SYRITIA Project";
            this.Author = "WelnoVex Software";
            // Version reports this plugin assembly's own version, while HostVersion below is the
            // lowest host version the plugin accepts.
            this.Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
            this.VersionsSupported = FSVersionsSupported.FS9;
            this.HostVersion = "1.47.11";
            this.Silent = false;
            this.RequiresProKey = false;
            // Must run after Name is assigned, because buildMenu copies Name into the menu item's
            // caption.
            this.Menu = buildMenu();
        }

        #endregion

        #region Event Declarations

        /// <summary>
        /// Delegate for ProcessObject method
        /// The plugin MUST implement this method if
        /// it wants to process objects when this event 
        /// in the host is fired.
        /// </summary>
        public event ProcessObjectDelegate ProcessObject
        {

            add
            {
                // Compare-and-swap loop: take a snapshot, build the combined delegate, and publish
                // it only if the field still holds the snapshot. If another thread changed the
                // field in the meantime, CompareExchange returns that newer value, which differs
                // from assumedValue, so the loop retries with it instead of dropping the other
                // thread's handler.
                ProcessObjectDelegate processHandler
                            = _processObject;
                ProcessObjectDelegate assumedValue;
                do
                {
                    assumedValue = processHandler;
                    ProcessObjectDelegate desiredValue
                                = (ProcessObjectDelegate)
                                    Delegate.Combine((Delegate)assumedValue, value);
                    processHandler = System.Threading.Interlocked.CompareExchange<ProcessObjectDelegate>(
                        ref _processObject, desiredValue, assumedValue);
                }
                while (processHandler != assumedValue);
            }
            remove
            {
                // Same retry loop as add; removing the last remaining handler leaves the field
                // null.
                ProcessObjectDelegate processHandler
                            = _processObject;
                ProcessObjectDelegate assumedValue;
                do
                {
                    assumedValue = processHandler;
                    ProcessObjectDelegate desiredValue
                                = (ProcessObjectDelegate)
                                    Delegate.Remove((Delegate)assumedValue, value);
                    processHandler = System.Threading.Interlocked.CompareExchange<ProcessObjectDelegate>(
                        ref _processObject, desiredValue, assumedValue);
                }
                while (processHandler != assumedValue);
            }
        }

        #endregion

        /// <summary>
        /// Returns a one-item list that places an entry captioned with the plugin's Name under the
        /// host's Help menu.
        /// </summary>
        private List<PluginMenuItem> buildMenu()
        {
            List<PluginMenuItem> menuItems = new List<PluginMenuItem>();

            PluginMenuItem menu = new PluginMenuItem()
                                   { Name = this.Name,
                                     HostLocation= MenuLocation.Help,
                                     Index=-1};
            menuItems.Add(menu);

            return menuItems;
        }

        #region IPlugin Members

        public void Initialize()
        {            
        }

        public bool CheckRegistered()
        {
            return true;
        }

        /// <summary>
        /// Packs major.minor.build into one integer as major*10000 + minor*100 + build for both
        /// sides. With HostVersion "1.47.11" the plugin needs 14711, so a host at 1.48.0 gives
        /// 14800 and passes, while 1.47.10 gives 14710 and fails.
        /// </summary>
        public bool CheckHostVersion(Version hostVersion)
        {
            string s = this.HostVersion;
            // A HostVersion with fewer than three parts throws IndexOutOfRangeException below, and
            // a non-numeric part throws FormatException from int.Parse.
            string[] v = s.Split('.');
            int pluginVersion = (int.Parse(v[0]) * 10000)
                    + (int.Parse(v[1]) * 100)
                    + int.Parse(v[2]);

            int appVersion = (hostVersion.Major * 10000)
                    + (hostVersion.Minor * 100)
                    + hostVersion.Build;

            return appVersion >= pluginVersion;
        }

        public void Dispose()
        {
        }

        public ReturnArgs Execute(string function, SceneryFile sceneryFile)
        {
            // Assigned before the null check, so a call with null also clears the stored file.
            this.SceneryFile = sceneryFile;

            // With no project loaded, NoData goes back to the host and the form is never opened.
            if (sceneryFile == null)
            {
                ReturnArgs ret2 = new ReturnArgs();
                ret2.ReturnCode = Result.NoData;
                ret2.ReturnDescription = "No Project File Loaded";
                return ret2;
            }

            // ShowDialog blocks until the window is closed. The form only reads the file, so the
            // result is always NoAction.
            TestPluginForm form = new TestPluginForm(this.SceneryFile);
            form.ShowDialog();

            ReturnArgs ret = new ReturnArgs();

            ret.ReturnCode = Result.NoAction;
            ret.ReturnDescription = string.Empty;

            return ret;
        }

        public Guid GUID
        {
            get { return _guid; }
            set { _guid = value; }
        }

        public IPluginHost Host
        {
            get { return _pluginHost; }
            set { _pluginHost = value; }
        }

        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }

        public string Description
        {
            get { return _description; }
            set { _description = value; }
        }

        public string Author
        {
            get { return _author; }
            set { _author = value; }
        }

        public bool Silent
        {
            get { return _silent; }
            set { _silent = value; }
        }

        public bool RequiresProKey
        {
            get { return _requiresProKey; }
            set { _requiresProKey = value; }
        }

        public string Version
        {
            get { return _version; }
            set { _version = value; }
        }

        public string HostVersion
        {
            get { return _hostVersion; }
            set { _hostVersion = value; }
        }

        public SceneryFile SceneryFile
        {
            get { return _sceneryFile; }
            set { _sceneryFile = value; }
        }

        public List<PluginMenuItem> Menu
        {
            get { return _menu; }
            set { _menu = value; }
        }

        public FSVersionsSupported VersionsSupported { get => _fsVersions; set => _fsVersions = value; }


        #endregion
    }
}
