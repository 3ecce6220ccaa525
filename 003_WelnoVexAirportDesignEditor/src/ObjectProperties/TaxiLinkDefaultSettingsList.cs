/*
 * Keeps the default taxi link settings as a list read from a text data file, with one entry per
 * line. The constructor loads the file, Save writes the entries back after backing up the old
 * file, and GetSettings finds an entry by path type.
 */
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using System.Collections.Generic;
using System.IO;

namespace WelnoVex.AirportDesignEditor.ObjectProperties
{
    public class TaxiLinkDefaultSettingsList : List<TaxiLinkDefaultSettings>
    {

        string datPath;

        /// <summary>
        /// The path is stored before Load so that Save later writes to the same file; ReadAllLines
        /// throws if the file is missing.
        /// </summary>
        public TaxiLinkDefaultSettingsList(string pDatPath)
        {
            datPath = pDatPath;
            Load();
        }

        private void Load()
        {
            string[] fileLines = System.IO.File.ReadAllLines(datPath);
            foreach (string line in fileLines)
            {
                var settings = new TaxiLinkDefaultSettings(line);
                this.Add(settings);
            }
        }
        public void Save()
        {
            // Any older .bak is deleted first because File.Move throws when the destination
            // exists, so only the previous saved version survives.
            if (System.IO.File.Exists(datPath))
            {
                string backupPath = datPath + ".bak";
                if (System.IO.File.Exists(backupPath))
                {
                    System.IO.File.Delete(backupPath);
                }
                System.IO.File.Move(datPath, backupPath);
            }

            using (StreamWriter writer = new StreamWriter(datPath))
            {
                foreach (TaxiLinkDefaultSettings settings in this)
                {
                    writer.WriteLine(settings.Serialize());
                }
            }
        }

        public TaxiLinkDefaultSettings GetSettings(TaxiPathType pathType)
        {
            foreach (TaxiLinkDefaultSettings settings in this)
            {
                // The first entry with a matching type wins, and null means no line had that type.
                if (settings.Path.PathType == pathType) return settings;
            }

            return null;
        }
    }
}
