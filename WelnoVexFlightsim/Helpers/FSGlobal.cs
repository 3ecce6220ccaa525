using WelnoVex.Flightsim.Scenery.SceneryFile;

namespace WelnoVex.Flightsim.Helpers
{
    /// <summary>Drawing settings shared by the editor and the model.</summary>
    public static class FSGlobal
    {
        /// <summary>Library objects are drawn with their detailed footprint, not a plain box.</summary>
        public static bool DrawDetailedFootprints { get; set; }

        /// <summary>How many steps an apron's curved edges are drawn with; 36 at the least.</summary>
        public static int MakeApronSteps { get; set; } = 36;

        /// <summary>The open project: the same file as FSEnvironment.SceneryFile.</summary>
        public static SceneryFile SceneryFile
        {
            get { return FSEnvironment.SceneryFile; }
            set { FSEnvironment.SceneryFile = value; }
        }
    }
}
