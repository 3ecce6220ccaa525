using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;

namespace WelnoVex.AirportDesignEditor
{
    /// <summary>
    /// The editor's start: the target simulator and its version folder, the settings, the data
    /// files in the order their readers need, then the main window. Arguments: a simulator
    /// version's name (FSX by default) and/or a project file to open.
    /// </summary>
    public static class Program
    {
        [STAThread]
        public static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            FSEnvironment.TargetVersion = FSVersion.FSX;
            foreach (string arg in args)
            {
                FSVersion version;
                if (!File.Exists(arg) && Enum.TryParse(arg, true, out version)) FSEnvironment.TargetVersion = version;
            }
            FSEnvironment.VersionFolder = Path.Combine(Application.StartupPath, FSEnvironment.TargetVersion.ToString());
            Application.ThreadException += (s, e) => RecordException(e.Exception);
            StartUp.Run();
            G.PropertyDialog = new SYRITIACommonPropertiesDialog();
            var main = new MainEditor();
            string project = args.FirstOrDefault(a => File.Exists(a));
            if (project != null) main.Shown += (s, e) => main.OpenProject(project);
            if (MainEditor.UpdateCheckDue()) main.Shown += (s, e) => { if (!MainEditor.CheckForUpdate(false)) main.Close(); };
            Application.Run(main);
        }

        /// <summary>Keeps the last exception in its file and tells the user.</summary>
        private static void RecordException(Exception ex)
        {
            LastExceptionLogger.Clear();
            LastExceptionLogger.AddData(ex.ToString());
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }
}
