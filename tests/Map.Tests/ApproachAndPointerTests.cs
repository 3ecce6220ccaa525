using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BrightIdeasSoftware;
using UMD.HCIL.Piccolo;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Listers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using Editor.Tests;
using Xunit;

namespace Map.Tests
{
    /// <summary>
    /// An approach added from the Objects menu, its legs edited from the map, edited and deleted from the
    /// Approaches list, undone and redone; adding ended by Mode > Pointer. The airport has a tower 100 m east of its
    /// reference point, which is in the middle of the map at one pixel per metre.
    /// </summary>
    [Collection("Editor")]
    public class ApproachAndPointerTests : MapTestBase
    {
        public ApproachAndPointerTests(EditorFixture editor)
        {
            var airport = new Airport { ICAO = "KAPP", AirportName = "Approach Field", Latitude = 47.45, Longitude = -122.3 };
            var project = new SceneryFile { ProjectName = "KAPP" };
            airport.Parent = project;
            project.Items.Add(airport);
            airport.Items.Add(new Tower { Position = new FSPoint(47.45, -122.3 + 100 / 75277.92), Parent = airport });
            // The properties dialog the program makes at start, which the map's Edit needs.
            if (G.PropertyDialog == null) G.PropertyDialog = new SYRITIACommonPropertiesDialog();
            open(project, Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "kapp-" + Guid.NewGuid().ToString("N") + ".ad4"));
        }

        public override void Dispose()
        {
            foreach (Form form in Application.OpenForms.OfType<MainEditor.ApproachEditor>().ToList()) form.Close();
            base.Dispose();
        }

        private static bool onMap(SYRITIAShapeBase shape) => G.Layers.GetLayer(shape).AllNodes.Contains(shape);

        private string status => main.Controls.OfType<StatusStrip>().SelectMany(s => s.Items.Cast<ToolStripItem>()).First().Text;

        /// <summary>An approach from 300 m east, 200 m north: its last leg runs from FAF (150, -100) to MAP, the reference point.</summary>
        private Approach newApproach()
        {
            menu("&Objects", "Approach");
            click(at(300, -200));
            return FSEnvironment.CurrentAirport.Items.OfType<Approach>().Single();
        }

        /// <summary>Lists > Approaches, its first row, and the Lister's button of that field name.</summary>
        private Lister pressOnTheRow(string button)
        {
            Lister lister = main.ShowList(ListType.Approaches);
            ((ObjectListView)typeof(Lister).GetField("objectList1", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(lister)).Items[0].Selected = true;
            ((Button)typeof(Lister).GetField(button, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(lister)).PerformClick();
            return lister;
        }

        [Fact]
        public void DoubleClickAndEditOnALegOpenTheApproachEditorOnIt()
        {
            Approach approach = newApproach();
            doubleClick(at(75, -50));
            MainEditor.ApproachEditor editor = Application.OpenForms.OfType<MainEditor.ApproachEditor>().Single();
            Assert.Same(approach, editor.Approach);
            Assert.False(G.PropertyDialog.Visible);
            editor.Close();
            main.Canvas.ContextMenuStrip.Items.Cast<ToolStripItem>().Single(i => i.Text == "&Edit").PerformClick();
            Assert.Same(approach.Items[2], Application.OpenForms.OfType<MainEditor.ApproachEditor>().Single().Controls.OfType<TreeView>().Single().SelectedNode.Tag);
            Assert.False(G.PropertyDialog.Visible);
        }

        [Fact]
        public void AnApproachDeletedFromItsListLeavesTheMap()
        {
            var legs = newApproach().Items.Select(l => (SYRITIAShapeBase)l.Tag).ToList();
            Assert.All(legs, l => Assert.True(onMap(l)));
            Lister lister = pressOnTheRow("delete");
            lister.Close();
            Assert.Empty(FSEnvironment.CurrentAirport.Items.OfType<Approach>());
            Assert.All(legs, l => Assert.False(onMap(l)));
        }

        [Fact]
        public void EditOnAnApproachRowOpensTheApproachEditorAndClosesTheList()
        {
            Approach approach = newApproach();
            Lister lister = pressOnTheRow("edit");
            Assert.Same(approach, Application.OpenForms.OfType<MainEditor.ApproachEditor>().Single().Approach);
            Assert.True(lister.IsDisposed);
        }

        [Fact]
        public void UndoOfAnAddedApproachTakesItsLegsOffTheMapAndRedoDrawsThem()
        {
            var legs = newApproach().Items.Select(l => (SYRITIAShapeBase)l.Tag).ToList();
            main.UndoMap();
            Assert.Empty(FSEnvironment.CurrentAirport.Items.OfType<Approach>());
            Assert.All(legs, l => Assert.False(onMap(l)));
            main.RedoMap();
            Assert.All(legs, l => Assert.True(onMap(l)));
        }

        [Fact]
        public void ALegDeletedAndUndoneStandsInItsOldPlace()
        {
            Approach approach = newApproach();
            var legs = approach.Items.ToList();
            // The IAF to FAF leg, half way between them.
            click(at(225, -150));
            Assert.Same(legs[1].Tag, G.Selection.FirstSelected);
            main.DeleteSelection();
            Assert.Equal(2, approach.Items.Count);
            main.UndoMap();
            Assert.Equal(legs, approach.Items);
        }

        [Fact]
        public void ModePointerEndsAddingAndTooFewPointsAddNothing()
        {
            menu("&Objects", "Blast Fence");
            menu("&Mode", "Pointer");
            click(at(100, 0));
            Tower tower = FSEnvironment.CurrentAirport.Items.OfType<Tower>().Single();
            Assert.Same(tower.Tag, G.Selection.FirstSelected);
            Assert.DoesNotContain("added", status);

            // One end of a runway, then a double click on it: no runway, and none said added.
            menu("&Objects", "Runway");
            click(at(-200, 100));
            doubleClick(at(-200, 100));
            Assert.Empty(FSEnvironment.CurrentAirport.Items.OfType<Runway>());
            Assert.DoesNotContain("added", status);
        }
    }
}
