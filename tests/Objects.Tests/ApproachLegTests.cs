/*
 * Builds a project in memory: an airport, three waypoints, and an approach of an IF leg, two TF
 * legs and a hold. It saves the project to a uniquely named .ad4 file, opens it in a new
 * MainEditor and checks each leg's drawn bounds in map metres. The editor is closed in finally, so
 * a failed assertion does not leave it open for the next test in the collection.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using WelnoVex.AirportDesignEditor;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using Editor.Tests;
using Xunit;

namespace Objects.Tests
{
    /// <summary>
    /// Shares the Editor collection fixture; xUnit runs tests in one collection one at a time.
    /// </summary>
    [Collection("Editor")]
    public class ApproachLegTests
    {
        private readonly EditorFixture editor;

        public ApproachLegTests(EditorFixture editor)
        {
            this.editor = editor;
        }

        /// <summary>
        /// An approach IF WP1, TF WP2, TF WP3, then a 2 NM hold at WP3 inbound 270, opened in the
        /// editor. Map metres from the airport (47.45, -122.3), Y south: 0.01 deg of latitude is
        /// 1111.306 m, of longitude 752.779 m (111319.444 * cos 47.45). WP1 (0, -5556.5), WP2
        /// (1505.6, -2222.6), WP3 (3763.9, 0). The hold runs 3704 m east of WP3 and 1852 m north,
        /// its turns (radius 926) reaching 926 m past each end.
        /// </summary>
        [Fact]
        public void LegsAreDrawnFromFixToFix()
        {
            var airport = new Airport { ICAO = "KAPP", Latitude = 47.45, Longitude = -122.3 };
            var project = new SceneryFile { ProjectName = "KAPP" };
            airport.Parent = project;
            project.Items.Add(airport);
            foreach (var wp in new[] { Tuple.Create("WP1", 47.50, -122.30), Tuple.Create("WP2", 47.47, -122.28), Tuple.Create("WP3", 47.45, -122.25) })
                airport.Items.Add(new Waypoint { WaypointIdent = wp.Item1, Position = new FSPoint(wp.Item2, wp.Item3), Parent = airport });
            var approach = new Approach { Position = new FSPoint(47.45, -122.3), Parent = airport };
            airport.Items.Add(approach);
            approach.Items.Add(new Leg { LegType = LegType.IF, FixIdent = "WP1", Parent = approach });
            approach.Items.Add(new Leg { LegType = LegType.TF, FixIdent = "WP2", Parent = approach });
            approach.Items.Add(new Leg { LegType = LegType.TF, FixIdent = "WP3", Parent = approach });
            // The hold is a MissedLeg at WP3, course 270, right turns, 2 NM long (3704 m).
            approach.Items.Add(new Leg(SceneryObjectType.MissedLeg) { LegType = LegType.HF, FixIdent = "WP3", Course = 270, Distance = 2, TurnDirection = TurnDirection.R, Parent = approach });
            // Written beside the fixture's version folder under a GUID name, so separate runs do
            // not share a file.
            string file = Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "kapp-" + Guid.NewGuid().ToString("N") + ".ad4");
            project.Save(file);
            var main = new MainEditor();
            try
            {
                main.Show();
                main.OpenProject(file);
                // Each leg's Tag is its Piccolo node, whose bounds are in map metres.
                RectangleF[] bounds = FSEnvironment.CurrentAirport.Items.OfType<Approach>().Single().Items
                    .Select(l => ((UMD.HCIL.Piccolo.PNode)l.Tag).Bounds).ToArray();
                // The IF leg only names its first fix and is drawn with empty bounds.
                Assert.True(bounds[0].IsEmpty);
                // Checks every edge within 1 m.
                Action<RectangleF, float, float, float, float> near = (b, x0, y0, x1, y1) =>
                    Assert.True(Math.Abs(b.Left - x0) < 1 && Math.Abs(b.Top - y0) < 1 && Math.Abs(b.Right - x1) < 1 && Math.Abs(b.Bottom - y1) < 1, b.ToString());
                near(bounds[1], 0, -5556.5f, 1505.6f, -2222.6f);
                near(bounds[2], 1505.6f, -2222.6f, 3763.9f, 0);
                // Hold: left 3763.9 - 926 = 2837.9, right 3763.9 + 3704 + 926 = 8393.9, from 1852
                // m north (Y -1852) down to WP3's line at Y 0.
                near(bounds[3], 3763.9f - 926, -1852, 3763.9f + 3704 + 926, 0);
            }
            finally
            {
                main.Close();
            }
        }
    }
}
