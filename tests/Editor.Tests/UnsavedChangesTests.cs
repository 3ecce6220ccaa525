/*
 * Checks that File > Exit on a new, unsaved project asks before closing. A Cancel answer leaves
 * the window open and writes no file, while a Yes answer saves to the project's file name, clears
 * the dirty flag and closes the window. Message boxes are answered from a queue by a WinForms
 * timer, so the count of answers left shows how many questions appeared.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Helpers;
using Xunit;

namespace Editor.Tests
{
    public partial class ProjectTests
    {
        /// <summary>File > Exit with an unsaved project asks: Cancel keeps the editor open, Yes saves and closes.</summary>
        [Fact]
        public void ExitAsksBeforeDroppingAnUnsavedProject()
        {
            var main = new MainEditor();
            main.Show();
            EditorFixture.WhenShown<NewAirportDialog>(dialog =>
            {
                // Only the ICAO, latitude and longitude boxes are filled; the other boxes keep
                // whatever the dialog starts with.
                var boxes = dialog.Controls.OfType<TextBox>().ToArray();
                boxes[0].Text = "kdty";
                boxes[2].Text = "47.45";
                boxes[3].Text = "-122.3";
                ((Button)dialog.AcceptButton).PerformClick();
            });
            main.NewProject();
            string file = Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "kdty.ad4");
            // The file does not exist yet. The Cancel branch is checked by the file still being
            // absent, and the Yes branch by the file being present.
            FSEnvironment.SceneryFile.Filename = file;
            var answers = new Queue<DialogResult>(new[] { DialogResult.Cancel, DialogResult.Yes });
            var answerer = new Timer { Interval = 50 };
            answerer.Tick += (s, e) =>
            {
                foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm").ToList())
                    box.DialogResult = answers.Dequeue();
            };
            answerer.Start();
            // The Exit item is found by its exact text, & mnemonic markers included. Single throws
            // if no item, or more than one, has that text.
            ToolStripItem exit = main.Menu("&File").DropDownItems.Cast<ToolStripItem>().Single(i => i.Text == "E&xit");
            try
            {
                exit.PerformClick();
                Assert.Single(answers);
                // The form is not disposed after the Cancel answer, which shows the close was
                // stopped.
                Assert.False(main.IsDisposed);
                Assert.False(File.Exists(file));

                exit.PerformClick();
                Assert.Empty(answers);
                // IsDisposed after the Yes answer shows that Exit closed the form once the save
                // had written the file.
                Assert.True(main.IsDisposed);
                Assert.True(File.Exists(file));
                Assert.False(G.ProjectIsDirty);
            }
            finally
            {
                answerer.Dispose();
                G.ProjectIsDirty = false;
                // The guard skips Close when the Yes answer has already closed and disposed the
                // window.
                if (!main.IsDisposed) main.Close();
            }
        }
    }
}
