using System;
using System.IO;
using System.Linq;
using WelnoVex.Flightsim.Types;
using System.Runtime.Serialization.Formatters.Binary;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.Flightsim.Scenery.SceneryFile
{
    /// <summary>
    /// A scenery project: the file that the editor opens, saves and compiles, and that the
    /// plug-in host hands to each plug-in. Items holds its airports and other objects. The
    /// project file (.syritia, .ad2, .ad3, .ad4) is the whole object tree written with the
    /// BinaryFormatter, the way the editor also keeps single objects (.gnb files).
    /// </summary>
    [Serializable]
    public partial class SceneryFile : SceneryBase
    {
        public SceneryFile()
        {
            Type = SceneryObjectType.SceneryFile;
        }

        /// <summary>The project file's full path; set by Save and Open.</summary>
        [field: NonSerialized]
        public string Filename { get; set; }

        public FileInfo FileInfo
        {
            get { return string.IsNullOrEmpty(Filename) ? null : new FileInfo(Filename); }
        }

        /// <summary>The project's name: the same value as Name.</summary>
        public string ProjectName
        {
            get { return Name; }
            set { Name = value; }
        }

        public int MajorVersion { get; set; }

        public int MinorVersion { get; set; }

        /// <summary>The airport's altitude has been changed from the stock one.</summary>
        public bool RevisedAltitude { get; set; }

        public bool CreateStub { get; set; }

        /// <summary>
        /// Writes the project to filename and makes it the project's file. A project without a
        /// name, or still named "new" (unsaved), takes the file's name.
        /// </summary>
        public void Save(string filename)
        {
            if (string.IsNullOrEmpty(Name) || Name.ToLowerInvariant() == "new") Name = Path.GetFileNameWithoutExtension(filename);
            using (var stream = File.Create(filename))
            {
                new BinaryFormatter().Serialize(stream, this);
            }
            Filename = Path.GetFullPath(filename);
        }

        public static SceneryFile Open(string filename)
        {
            using (var stream = File.OpenRead(filename))
            {
                var file = (SceneryFile)new BinaryFormatter().Deserialize(stream);
                file.Filename = Path.GetFullPath(filename);
                return file;
            }
        }

        // Members below were appended for the lists and the stock airport load.

        /// <summary>The objects the user hid from the map.</summary>
        public CustomHideList HiddenList { get; set; } = new CustomHideList();

        /// <summary>The file's airport with that ICAO, or null.</summary>
        public Airport GetSingleAirport(string icao)
        {
            return Items.OfType<Airport>().FirstOrDefault(a => string.Equals(a.ICAO, icao, StringComparison.OrdinalIgnoreCase));
        }
    }
}
