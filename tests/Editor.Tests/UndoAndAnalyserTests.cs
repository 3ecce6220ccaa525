/*
 * Covers two main-window flows on ProjectTests: undoing an edit made through the shared properties
 * dialog, and the question the editor asks before another open replaces an edited project. Both
 * tests show the window, and in finally they clear G.ProjectIsDirty and close it, so a failed
 * assertion leaves neither a dirty project nor an open form behind. Message boxes are answered by
 * a WinForms timer that sets the DialogResult of each visible MessageBoxForm from a queue, so the
 * number of answers left shows how many questions were asked.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using Xunit;

namespace Editor.Tests
{
    public partial class ProjectTests
    {
        /// <summary>Undo of a properties-dialog edit from the map also takes back what Save changed in the runway's child records; Redo brings it again.</summary>
        [Fact]
        public void UndoOfTheDialogsEditRestoresTheRunwaysApproachLights()
        {
            // A one-runway airport is saved first, so the map test starts from OpenProject. After
            // that open the runway's Tag holds the map shape that gets selected below.
            var project = new SceneryFile { ProjectName = "KUND" };
            var airport = new Airport { ICAO = "KUND", Latitude = 47.45, Longitude = -122.3, Parent = project };
            project.Items.Add(airport);
            airport.Items.Add(new Runway { Length = 2000, Width = 45, Position = new FSPoint(47.45, -122.3), Parent = airport });
            string file = Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "kund.ad4");
            project.Save(file);
            // The properties dialog is a shared global. It is created only when no earlier test
            // made one, and the finally block hides it rather than disposing it.
            if (G.PropertyDialog == null) G.PropertyDialog = new SYRITIACommonPropertiesDialog();
            var main = new MainEditor();
            main.Show();
            try
            {
                main.OpenProject(file);
                Runway runway = FSEnvironment.CurrentAirport.Items.OfType<Runway>().Single();
                // Selecting the runway's shape is what makes EditSelection open the dialog on this
                // runway.
                G.Selection.Click((SYRITIAShapeBase)runway.Tag, false);
                main.EditSelection();
                ((CheckBox)G.PropertyDialog.Controls.Find("gotRunwayPrimaryApproachLights", true)[0]).Checked = true;
                ((Button)G.PropertyDialog.Controls.Find("saveButton", true)[0]).PerformClick();
                Assert.True(runway.PrimaryApproachLights.Active);

                // After Undo the project is saved and read again from disk, so the check sees what
                // Save wrote rather than the runway held in memory.
                main.UndoMap();
                Assert.True(main.SaveProject(false));
                Assert.False(SceneryFile.Open(file).Items[0].Items.OfType<Runway>().Single().PrimaryApproachLights.Active);
                // Redo is checked on the in-memory runway, the same instance that was selected
                // above.
                main.RedoMap();
                Assert.True(runway.PrimaryApproachLights.Active);
            }
            finally
            {
                G.PropertyDialog.Hide();
                // The dirty flag is cleared before Close, so closing does not meet an unsaved
                // project.
                G.ProjectIsDirty = false;
                main.Close();
            }
        }

        /// <summary>The analyser's Open and stock-airport open ask before dropping an edited project: Cancel keeps it, No replaces it.</summary>
        [Fact]
        public void TheAnalysersOpenAsksBeforeDroppingAnEditedProject()
        {
            var main = new MainEditor();
            main.Show();
            // Three answers are queued: the BGL open and the first KNEW open each take a Cancel,
            // and the second KNEW open takes the No. One more question than this would dequeue
            // from an empty queue, and Dequeue then throws InvalidOperationException inside the
            // tick.
            var answers = new Queue<DialogResult>(new[] { DialogResult.Cancel, DialogResult.Cancel, DialogResult.No });
            // This is the WinForms Timer. Its ticks arrive through the message loop, which keeps
            // running while a modal message box is open, so the tick can answer that box.
            var answerer = new Timer { Interval = 50 };
            answerer.Tick += (s, e) =>
            {
                // ToList copies the open forms first, because setting DialogResult on a modal form
                // closes it and changes Application.OpenForms while the loop is still running.
                foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm").ToList())
                    box.DialogResult = answers.Dequeue();
            };
            answerer.Start();
            try
            {
                // The project is still clean at this point, so this open asks nothing and uses no
                // answer.
                main.OpenStockAirport("KOLD", "Old Field", null);
                G.ProjectIsDirty = true;
                // With the project dirty, this open and the next each take one Cancel. That leaves
                // one answer in the queue, with KOLD still loaded and still dirty.
                main.OpenBglProject(Path.Combine(editor.VersionFolder, "none.bgl"));
                main.OpenStockAirport("KNEW", "New Field", null);
                Assert.Single(answers);
                Assert.Equal("KOLD", FSEnvironment.CurrentAirport.ICAO);
                Assert.True(G.ProjectIsDirty);

                // The No answer lets the open drop the edited KOLD project and load KNEW, which
                // uses up the last answer.
                main.OpenStockAirport("KNEW", "New Field", null);
                Assert.Empty(answers);
                Assert.Equal("KNEW", FSEnvironment.CurrentAirport.ICAO);
            }
            finally
            {
                answerer.Dispose();
                G.ProjectIsDirty = false;
                main.Close();
            }
        }
    }
}
