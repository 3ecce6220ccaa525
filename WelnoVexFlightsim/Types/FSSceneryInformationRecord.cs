using System;
using System.IO;

namespace WelnoVex.Flightsim.Types
{
    /// <summary>A scenery file found by a scan: where it is, its scenery area's layer and state.</summary>
    public class FSSceneryInformationRecord
    {
        public string FullPath { get; set; } = string.Empty;

        public string Folder
        {
            get { return Path.GetDirectoryName(FullPath); }
        }

        public string Filename
        {
            get { return Path.GetFileName(FullPath); }
        }

        /// <summary>".bgl", or ".adedis" for a file the user disabled.</summary>
        public string Extension
        {
            get { return Path.GetExtension(FullPath).ToLowerInvariant(); }
        }

        /// <summary>The area's layer in scenery.cfg; the highest shows.</summary>
        public int Layer { get; set; }

        public bool LayerIsActive { get; set; }

        public bool Enabled
        {
            get { return Extension == ".bgl"; }
        }

        public bool IsStock { get; set; }

        public bool ContainsAirport { get; set; }

        public bool IncludeInLoadAll { get; set; }
    }
}
