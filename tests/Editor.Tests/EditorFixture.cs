using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using Xunit;

namespace Editor.Tests
{
    /// <summary>
    /// The editor's start, run once for the test assembly as Program.Main runs it: FSX, with a
    /// version folder holding a copy of the data files the build ships.
    /// </summary>
    public class EditorFixture
    {
        public EditorFixture()
        {
            VersionFolder = Path.Combine(Path.GetTempPath(), "editor-tests-" + Guid.NewGuid().ToString("N"), "FSX");
            CopyFolder(Path.Combine(Path.GetDirectoryName(typeof(EditorFixture).Assembly.Location), "..", "..", "..", "out", "FSX"), VersionFolder);
            FSEnvironment.TargetVersion = FSVersion.FSX;
            FSEnvironment.VersionFolder = VersionFolder;
            StartUp.Run();
        }

        public string VersionFolder { get; private set; }

        private static void CopyFolder(string from, string to)
        {
            Directory.CreateDirectory(to);
            foreach (string file in Directory.GetFiles(from))
                File.Copy(file, Path.Combine(to, Path.GetFileName(file)));
        }

        /// <summary>Runs the action on the first open form of type T once it shows, as a user would act on it.</summary>
        public static void WhenShown<T>(Action<T> act) where T : Form
        {
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                T form = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
                if (form == null) return;
                timer.Stop();
                act(form);
            };
            timer.Start();
        }
    }

    [CollectionDefinition("Editor")]
    public class EditorCollection : ICollectionFixture<EditorFixture>
    {
    }
}
