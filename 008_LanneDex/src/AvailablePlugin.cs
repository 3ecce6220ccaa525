/*
 * Holds one plugin's settings record: a GUID and a load-on-startup flag that round-trip through a
 * "guid,flag" text line, plus runtime-only state (availability, loaded instance, assembly path)
 * that is never written out.
 */
using System;

namespace LanneDex {
    public class AvailablePlugin {
        #region Variables

        private string guid;
        private bool loadOnStartup;

        #region Not serialized

        private Boolean available;
        private IPlugin instance;
        private string assemblyPath;

        #endregion

        #endregion

        #region Construct

        public AvailablePlugin() {
            Available = false;
            LoadOnStartup = false;
            GUID = string.Empty;
        }

        /// <summary>
        /// Availability is not stored, so it is reset to false after parsing.
        /// </summary>
        public AvailablePlugin(string data) {
            this.DeSerialize(data);
            Available = false;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Produces e.g. "abc,True", the form DeSerialize reads back.
        /// </summary>
        public string Serialize() {
            return string.Format("{0},{1}", GUID, LoadOnStartup);
        }

        /// <summary>
        /// Needs at least two comma-separated fields, and bool.Parse throws unless the second reads
        /// true or false in any letter case.
        /// </summary>
        public void DeSerialize(string data) {
            var commaDelimitedValues = data.Split(',');
            GUID = commaDelimitedValues[0];
            LoadOnStartup = bool.Parse(commaDelimitedValues[1]);
        }

        #endregion

        #region Properties

        public string GUID { get { return guid; } set { guid = value; } }
        public bool LoadOnStartup { get { return loadOnStartup; } set { loadOnStartup = value; } }

        #region Not Serialized

        public Boolean Available { get { return available; } set { available = value; } }
        public IPlugin Instance { get { return instance; } set { instance = value; } }
        public string AssemblyPath { get { return assemblyPath; } set { assemblyPath = value; } }

        #endregion

        #endregion

        /// <summary>
        /// Instance must be set first, or this throws a NullReferenceException.
        /// </summary>
        public override string ToString() {
            return Instance.Name;
        }
    }
}
