/*
 * Drives the editor's main window through creating, saving and reopening an airport project, and
 * checks that the airport and the project settings come back. ProjectTests is split over several
 * files. The EditorFixture that xUnit passes into the constructor is stored here for all of them,
 * and they write project files into the parent of its VersionFolder. The Collection attribute puts
 * these tests in one xUnit collection, so they never run in parallel with each other.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using Xunit;

namespace Editor.Tests
{
    [Collection("Editor")]
    public partial class ProjectTests
    {
        private readonly EditorFixture editor;

        public ProjectTests(EditorFixture editor)
        {
            this.editor = editor;
        }

        [Fact]
        public void NewSaveAndOpenBringTheAirportBack()
        {
            var main = new MainEditor();
            // The callback for NewAirportDialog is registered before NewProject is called. It
            // fills the text boxes by their position in the dialog's Controls collection, so
            // reordering the dialog's boxes changes which field gets which value.
            EditorFixture.WhenShown<NewAirportDialog>(dialog =>
            {
                var boxes = dialog.Controls.OfType<TextBox>().ToArray();
                boxes[0].Text = "ktst";
                boxes[1].Text = "Test Field";
                boxes[2].Text = "47.4502";
                boxes[3].Text = "-122.3088";
                boxes[4].Text = "132.5";
                ((Button)dialog.AcceptButton).PerformClick();
            });
            main.NewProject();
            // The file name is set by hand on the scenery file, and the same path is used again
            // later to reopen the project and to check the recent-files list.
            string file = Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "ktst.ad4");
            FSEnvironment.SceneryFile.Filename = file;
            Assert.True(main.SaveProject(false));
            Assert.True(File.Exists(G.ProjectSettingsFilePath));

            // Both globals are cleared before reopening, so the assertions below can only pass on
            // what OpenProject read back from the file.
            FSEnvironment.SceneryFile = null;
            FSEnvironment.CurrentAirport = null;
            new MainEditor().OpenProject(file);

            Airport airport = FSEnvironment.CurrentAirport;
            // The ICAO was typed as ktst and reads back upper-cased as KTST, while the project
            // name keeps the lower-case ktst.
            Assert.Equal("KTST", airport.ICAO);
            Assert.Equal("Test Field", airport.AirportName);
            Assert.Equal(47.4502, airport.Latitude, 6);
            Assert.Equal(-122.3088, airport.Longitude, 6);
            Assert.Equal(132.5, airport.Altitude, 6);
            Assert.Equal("ktst", G.CurrentProjectSettings.ProjectName);
            Assert.Contains(file, G.MruList.Files);
        }
    }
}
