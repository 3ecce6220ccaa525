/*
 * Tests for navaids, approaches, ground polygons and lines, library object records, exclusion
 * rectangles and the scenery scanner. Most records are checked by saving a SceneryFile to a
 * temporary file and opening it again through SaveAndOpen. The ground-poly tests reach the
 * ground-poly library's non-public record classes by reflection to build the string arrays that
 * library works with, then check that CustomGroundPoly and CustomGroundLine convert to and from
 * them. The scanner test writes a small scenery.cfg and hand-built BGL files into a temp folder
 * and points FSEnvironment.SceneryConfigPath at it.
 */
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.Scanners;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using Xunit;

namespace Flightsim.Tests
{
    public class NavaidAndObjectTests
    {
        /// <summary>
        /// Save and Open both run before the finally block deletes the temporary file, because the
        /// return value is computed first.
        /// </summary>
        private static SceneryFile SaveAndOpen(SceneryFile file)
        {
            string path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".syritia");
            try
            {
                file.Save(path);
                return SceneryFile.Open(path);
            }
            finally
            {
                File.Delete(path);
            }
        }

        [Fact]
        public void IlsOwnsOneGlideSlopeAndOneDmeThroughSaveAndUndo()
        {
            // The ILS is a Vor with the Ils type, parented to a plain SceneryObject of runway
            // type; a bare Vor with no parent reports itself as an orphan.
            var runway = new SceneryObject { Type = SceneryObjectType.Runway };
            var ils = new Vor { Type = SceneryObjectType.Ils, Ident = "IZRH", VorName = "ILS 14", Parent = runway };
            runway.Items.Add(ils);
            ils.Glideslope = new GlideSlope();
            ils.Dme = new DME { Name = "first" };
            // Assigning Dme a second time replaces the first DME, so Items ends with two children,
            // the glideslope and the second DME, both parented to the ILS.
            ils.Dme = new DME { Name = "second" };
            ils.GlideslopePresent = ils.DmePresent = true;

            Assert.False(ils.IlsIsOrphan);
            Assert.True(new Vor().IlsIsOrphan);
            Assert.Equal(2, ils.Items.Count);
            Assert.Equal("second", ils.Dme.Name);
            Assert.Same(ils, ils.Dme.Parent);
            Assert.Same(ils, ils.Glideslope.Parent);

            // Deleting the DME as the editor does: the ILS is recorded, then changed; undo brings both back.
            ils.Do(true);
            ils.RemoveItem(ils.Dme);
            ils.DmePresent = false;
            Assert.Null(ils.Dme);
            ils.Undo(true);
            Assert.True(ils.DmePresent);
            Assert.Equal("second", ils.Dme.Name);
            ils.Redo(true);
            Assert.Null(ils.Dme);
            Assert.False(ils.DmePresent);
            // This last Undo restores the DME, so the save below writes the ILS with both of its
            // children.
            ils.Undo(true);

            var file = new SceneryFile();
            file.Items.Add(runway);
            runway.Parent = file;
            // After the round trip, the DME and glideslope are parented to the reread ILS, and the
            // glideslope Pitch, never set here, reads 3.
            var back = (Vor)SaveAndOpen(file).Items[0].Items[0];
            Assert.Equal("IZRH", back.Ident);
            Assert.Same(back, back.Dme.Parent);
            Assert.Same(back, back.Glideslope.Parent);
            Assert.Equal(3, back.Glideslope.Pitch);
            Assert.False(back.IlsIsOrphan);
        }

        [Fact]
        public void ApproachLegsKeepTheirOrderAndKindsThroughSave()
        {
            // Of the five leg kinds, the first three go in as plain Leg objects and the last two
            // are built as MissedLeg; the transition is added last.
            var approach = new Approach { ApproachType = ApproachType.ILS, FixIdent = "ZH714", RunwayNumber = (RunwayNumber)14 };
            var kinds = new[] { LegType.IF, LegType.TF, LegType.CF, LegType.CA, LegType.HM };
            foreach (var kind in kinds.Take(3)) approach.Items.Add(new Leg { LegType = kind, Parent = approach });
            foreach (var kind in kinds.Skip(3)) approach.Items.Add(new Leg(SceneryObjectType.MissedLeg) { LegType = kind, Parent = approach });
            var transition = new Transition { FixIdent = "GIPOL", Parent = approach };
            transition.Items.Add(new DMEArc { Ident = "KLO", Radial = 90, Distance = 12, Parent = transition });
            transition.Items.Add(new Leg(SceneryObjectType.Leg) { LegType = LegType.TF, FixIdent = "ZH714" });
            approach.Items.Add(transition);

            var file = new SceneryFile();
            file.Items.Add(approach);
            var back = (Approach)SaveAndOpen(file).Items[0];

            // The legs read back in the order they were added, and OfType<Leg> leaves out the
            // Transition.
            Assert.Equal(kinds, back.Items.OfType<Leg>().Select(l => l.LegType).ToArray());
            // The plain legs come back typed as FinalLeg.
            Assert.Equal(new[] { SceneryObjectType.FinalLeg, SceneryObjectType.FinalLeg, SceneryObjectType.FinalLeg, SceneryObjectType.MissedLeg, SceneryObjectType.MissedLeg, SceneryObjectType.Transition },
                back.Items.Select(i => i.Type).ToArray());
            var arc = Assert.IsType<DMEArc>(back.Items[5].Items[0]);
            Assert.Equal(SceneryObjectType.DmeArc, arc.Type);
            // The transition keeps its DME arc at index 0 and its leg at index 1.
            Assert.Equal("ZH714", ((Leg)back.Items[5].Items[1]).FixIdent);
            Assert.Equal((RunwayNumber)14, back.RunwayNumber);
        }

        // The ground-poly library's own record class (Common.GP, internal to part 001).
        private static readonly Assembly Gp = typeof(SYRITIA_GroundPolys.SYRITIA_GroundPolys).Assembly;

        /// <summary>
        /// The type is found by its nested CLR name, Common+type, and the true argument lets
        /// Activator call a non-public constructor.
        /// </summary>
        private static object NewGp(string type) => Activator.CreateInstance(Gp.GetType("SYRITIA_GroundPolys.Common+" + type), true);

        /// <summary>
        /// Set and Get reach a public or non-public instance field by name. GetField returns null
        /// for a wrong name, so the call then throws NullReferenceException.
        /// </summary>
        private static void Set(object o, string field, object value) => o.GetType().GetField(field, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).SetValue(o, value);

        private static object Get(object o, string field) => o.GetType().GetField(field, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(o);

        /// <summary>
        /// Calls the record's non-public, parameterless toStringArray method.
        /// </summary>
        private static string[] ToStringArray(object gp) => (string[])gp.GetType().GetMethod("toStringArray", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(gp, null);

        /// <summary>
        /// The method is called with the array, a start index, an empty string and the full flag.
        /// The tests expect the returned int to equal the array length when the record runs to the
        /// end of the array.
        /// </summary>
        private static int FromStringArray(object gp, string[] data, int start, bool full)
        {
            var args = new object[] { data, start, string.Empty, full };
            return (int)gp.GetType().GetMethod("fromStringArray", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(gp, args);
        }

        [Fact]
        public void GroundPolyTravelsToAndFromThePartOneRecordUnchanged()
        {
            // The polygon is given three vertices, and the test asserts it is valid with them.
            var poly = new CustomGroundPoly { GpLayer = 30 };
            foreach (var p in new[] { (47.45, 8.55), (47.46, 8.55), (47.46, 8.56) })
                poly.Items.Add(new SceneryObject { Position = new FSPoint(p.Item1, p.Item2), Parent = poly });
            Assert.True(poly.IsValid);

            // A new object: ID, type 0, layer, vertex count, "lat|lon" in radians, nothing more.
            var edit = (string[])poly.SerializeForGpEdit().GetData(typeof(string[]));
            // Skip(1).Take(3) picks the type, the layer and the vertex count.
            Assert.Equal(new[] { "0", "30", "3" }, edit.Skip(1).Take(3));
            // The ID, three header fields and three vertex strings give seven elements.
            Assert.Equal(7, edit.Length);

            // What part 001's editor builds from it and hands back when saved.
            var gp = NewGp("GP");
            // The values set here are checked again after DeSerializeFromGpEditor: the layer, both
            // textures, and the 1.5 back width.
            Set(gp, "ID", edit[0]);
            Set(gp, "Type", 0);
            Set(gp, "Layer", 30);
            Set(gp, "Texture", "Asphalt_1");
            Set(gp, "BackTexture", "Edge_2");
            Set(gp, "BackWidth_M", 1.5f);
            var shape = NewGp("Poly");
            var vertices = (IList)Get(shape, "Vertex");
            // Skip(4) leaves only the vertex strings. Each lat|lon pair is split and passed,
            // together with 0.5 and 0.25, to Vertex's non-public four-argument constructor.
            foreach (var ll in edit.Skip(4))
            {
                var f = ll.Split('|');
                vertices.Add(Activator.CreateInstance(Gp.GetType("SYRITIA_GroundPolys.Common+Vertex"), BindingFlags.Instance | BindingFlags.NonPublic, null,
                    new object[] { double.Parse(f[0]), double.Parse(f[1]), 0.5f, 0.25f }, null));
            }
            ((IList)Get(gp, "Poly")).Add(shape);
            string[] confirmed = ToStringArray(gp);
            // 47.45 × π / 180 is about 0.82816, so the vertex strings reached the library's record
            // unchanged.
            Assert.Equal(47.45 * Math.PI / 180, (double)Get(vertices[0], "Lat"), 12);

            poly.DeSerializeFromGpEditor(new DataObject(confirmed));
            Assert.Equal(30, poly.GpLayer);
            Assert.Equal("Asphalt_1", poly.MainTexture);
            Assert.Equal("Edge_2", poly.OutLineTexture);
            Assert.Equal(1.5f, poly.OutLineWidth);
            // The whole confirmed array is kept in GpConfirmEditData.
            Assert.Equal(confirmed, poly.GpConfirmEditData);

            // Opened again, the editor reads the object's own data after the vertices to its end.
            edit = (string[])poly.SerializeForGpUpdate().GetData(typeof(string[]));
            // For an object that has already been edited, element 1 holds -1 instead of the type.
            Assert.Equal("-1", edit[1]);
            var reread = NewGp("GP");
            // 4 + 3 is the index just past the ID, the three header fields and the three vertex
            // strings, and reading from there must reach exactly the end of the array.
            Assert.Equal(edit.Length, FromStringArray(reread, edit, 4 + 3, false));
            // With ID and Layer set as before, the reread record must give the same strings as the
            // confirmed one.
            Set(reread, "ID", edit[0]);
            Set(reread, "Layer", 30);
            Assert.Equal(confirmed, ToStringArray(reread));

            // The compile reads the confirmed records whole.
            Assert.Equal(confirmed.Length, FromStringArray(NewGp("GP"), confirmed, 0, true));
        }

        [Fact]
        public void GroundLineTakesItsWidthsAndPatternFromThePartOneRecord()
        {
            var line = new CustomGroundLine();
            line.Items.Add(new SceneryObject { Position = new FSPoint(1, 2) });
            // A single vertex leaves the line invalid, so a second vertex is added before
            // serialising.
            Assert.False(line.IsValid);
            line.Items.Add(new SceneryObject { Position = new FSPoint(1.001, 2) });
            // A line serialises with type 1, where the polygon above gave 0.
            Assert.Equal("1", ((string[])line.SerializeForGpEdit().GetData(typeof(string[])))[1]);

            var gp = NewGp("GP");
            Set(gp, "Type", 1);
            Set(gp, "Layer", 40);
            Set(gp, "Texture", "Lines");
            Set(gp, "LineType", "Dashed");
            Set(gp, "LineWidth_M", 0.3f);
            Set(gp, "BackTexture", "Black");
            Set(gp, "BackWidth_M", 0.5f);
            // LineType, LineWidth_M, BackTexture and BackWidth_M land in TextureType,
            // MainLineWidth, BackingOutlineTexture and BackingOutlineWidth.
            line.DeSerializeFromGpEditor(new DataObject(ToStringArray(gp)));

            Assert.Equal(40, line.GpLayer);
            Assert.Equal("Dashed", line.TextureType);
            Assert.Equal(0.3f, line.MainLineWidth);
            Assert.Equal("Black", line.BackingOutlineTexture);
            Assert.Equal(0.5f, line.BackingOutlineWidth);
            Assert.True(line.IsValid);
        }

        [Fact]
        public void LibraryObjectRecordLineReadsBackAsWritten()
        {
            var record = new FSLibraryObjectRecord
            {
                GUID = Guid.NewGuid(), Name = "Hangar", Library = "hangars.bgl", Category = "Buildings",
                LibraryObjectType = LibraryObjectType.KnownLibrary, X = 40.5, Y = 30, XMin = -20.25, YMin = -15, XMax = 20.25, YMax = 15, Facing = 90
            };
            // The record is rebuilt from Serialize's output and then from that copy's
            // SerializeString, so both outputs must read back to the same values.
            var back = new FSLibraryObjectRecord(new FSLibraryObjectRecord(record.Serialize()).SerializeString());
            Assert.Equal(record.GUID, back.GUID);
            Assert.Equal("Hangar", back.Name);
            Assert.Equal(new[] { 40.5, 30, -20.25, -15, 20.25, 15, 90 }, new[] { back.X, back.Y, back.XMin, back.YMin, back.XMax, back.YMax, back.Facing });
            Assert.Equal(LibraryObjectType.KnownLibrary, back.LibraryObjectType);
            // Text that is not a GUID leaves the GUID as Guid.Empty instead of throwing.
            Assert.Equal(Guid.Empty, new FSLibraryObjectRecord("not a guid").GUID);
        }

        [Fact]
        public void ExclusionRectangleRemovesOnlyTheKindsItNamesInsideIt()
        {
            // Assuming the rectangle is centred on 47,8, a latitude 0.004 degree away is about 445
            // m off, inside half the 1000 m height, and 0.006 degree is about 667 m, outside. At
            // 47 degrees, 0.012 degree of longitude is about 911 m, inside half the 2000 m width,
            // and 0.014 degree is about 1063 m, outside.
            var rectangle = new ExclusionRectangle { Position = new FSPoint(47, 8), ExcludeWidth = 2000, ExcludeHeight = 1000, ExcludeLibraryObjects = true };
            // The tested item sits under a parent that carries the position, so the position is
            // taken from the parent and the kind from the child.
            SceneryObject Placed(double lat, double lon, SceneryBase item)
            {
                var placed = new SceneryObject { Position = new FSPoint(lat, lon) };
                placed.Items.Add(item);
                return placed;
            }

            Assert.True(rectangle.Excludes(Placed(47.004, 8.012, new LibraryObject())));
            Assert.False(rectangle.Excludes(Placed(47.006, 8, new LibraryObject())));
            Assert.False(rectangle.Excludes(Placed(47, 8.014, new LibraryObject())));
            // An Effect inside the rectangle stays while only library objects are excluded, and is
            // excluded once ExcludeAll is set.
            Assert.False(rectangle.Excludes(Placed(47, 8, new Effect())));
            rectangle.ExcludeAll = true;
            Assert.True(rectangle.Excludes(Placed(47, 8, new Effect())));
        }

        // A BGL file in the published layout holding one airport section with one airport record.
        private static byte[] AirportBgl(string icao)
        {
            uint packed = 0;
            // The ICAO is packed in base 38, with digits as 2 to 11 and letters from 12 up. For
            // LSZH this gives ((23·38+30)·38+37)·38+19 = 1306801.
            foreach (var c in icao) packed = packed * 38 + (uint)(char.IsDigit(c) ? c - '0' + 2 : c - 'A' + 12);
            // The buffer is 0x38 + 20 + 16 + 0x34 = 144 bytes, and every byte not written below
            // stays zero; the block at 0x5C runs 0x34 bytes, which ends it exactly.
            var bgl = new byte[0x38 + 20 + 16 + 0x34];
            BitConverter.GetBytes(0x19920201).CopyTo(bgl, 0);
            BitConverter.GetBytes(1).CopyTo(bgl, 0x14);
            BitConverter.GetBytes(0x03).CopyTo(bgl, 0x38);
            BitConverter.GetBytes(1).CopyTo(bgl, 0x38 + 8);
            BitConverter.GetBytes(0x38 + 20).CopyTo(bgl, 0x38 + 12);
            BitConverter.GetBytes(1).CopyTo(bgl, 0x4C + 4);
            BitConverter.GetBytes(0x5C).CopyTo(bgl, 0x4C + 8);
            BitConverter.GetBytes(0x34).CopyTo(bgl, 0x4C + 12);
            BitConverter.GetBytes((short)0x3C).CopyTo(bgl, 0x5C);
            BitConverter.GetBytes(0x34).CopyTo(bgl, 0x5C + 2);
            // The packed ident is written 0x28 bytes into the block that starts at 0x5C.
            BitConverter.GetBytes(packed).CopyTo(bgl, 0x5C + 0x28);
            return bgl;
        }

        [Fact]
        public void ScanListsTheAreasFilesHoldingTheAirportHighestLayerFirst()
        {
            string root = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            // Four area folders are created, each with a scenery subfolder; the cfg also names a
            // fifth area, Gone, that is never created.
            foreach (var area in new[] { "Low", "High", "Off", "Scenery/World" }) Directory.CreateDirectory(Path.Combine(root, area, "scenery"));
            // LSZH appears in Low, in High as an .adedis file, in the inactive Off area and in the
            // stock World area, while High also holds an LSGG file that must not match.
            File.WriteAllBytes(Path.Combine(root, "Low", "scenery", "lszh_low.bgl"), AirportBgl("LSZH"));
            File.WriteAllBytes(Path.Combine(root, "High", "scenery", "lszh_high.adedis"), AirportBgl("LSZH"));
            File.WriteAllBytes(Path.Combine(root, "High", "scenery", "lsgg.bgl"), AirportBgl("LSGG"));
            File.WriteAllBytes(Path.Combine(root, "Off", "scenery", "lszh_off.bgl"), AirportBgl("LSZH"));
            File.WriteAllBytes(Path.Combine(root, "Scenery/World", "scenery", "lszh_stock.bgl"), AirportBgl("LSZH"));
            // The layers are World 1, Low 2, Off 3 (inactive), High 4 and Gone 5, whose folder
            // does not exist.
            File.WriteAllText(Path.Combine(root, "scenery.cfg"), string.Join("\n", "[General]", "Title=FS",
                "[Area.001]", "Title=World", "Local=Scenery\\World", "Layer=1", "Active=TRUE",
                "[Area.002]", "Local=Low", "Layer=2", "Active=TRUE", "[Area.003]", "Local=Off", "Layer=3", "Active=FALSE",
                "[Area.004]", "Local=High", "Layer=4", "Active=TRUE", "[Area.005]", "Local=Gone", "Layer=5", "Active=TRUE"));
            FSEnvironment.SceneryConfigPath = root;
            try
            {
                var controller = new SceneryInformationController();
                string missing = null;
                // FolderNotFound passes a comma-separated message, and its second field is kept as
                // the missing path.
                controller.FolderNotFound += m => missing = m.Split(',')[1];
                controller.Scan(new SceneryScanArgs { ScanIdent = "LSZH" });

                // Without the two flags, Off, World and the LSGG file are left out, and the
                // matches come highest layer first. The .adedis file is listed but not enabled.
                Assert.Equal(new[] { "lszh_high.adedis", "lszh_low.bgl" }, controller.MatchingFiles().Select(r => r.Filename).ToArray());
                Assert.Equal(new[] { 4, 2 }, controller.MatchingFiles().Select(r => r.Layer).ToArray());
                Assert.False(controller.MatchingFiles()[0].Enabled);
                Assert.True(controller.MatchingFiles()[1].Enabled && controller.MatchingFiles()[1].ContainsAirport);
                Assert.Equal(Path.Combine(root, "Gone", "scenery"), missing);

                // With both flags set, Off at layer 3 and the stock World file at layer 1 join the
                // list, still ordered by descending layer.
                controller.Scan(new SceneryScanArgs { ScanIdent = "LSZH", IncludeInActiveSceneryAreas = true, IncludePreLoadFiles = true });
                Assert.Equal(new[] { 4, 3, 2, 1 }, controller.MatchingFiles().Select(r => r.Layer).ToArray());
                Assert.True(controller.MatchingFiles()[3].IsStock);
                Assert.False(controller.MatchingFiles()[1].LayerIsActive);
            }
            finally
            {
                // SceneryConfigPath is global, so it is reset before the folder is deleted to keep
                // later code from reading the deleted folder.
                FSEnvironment.SceneryConfigPath = string.Empty;
                Directory.Delete(root, true);
            }
        }
    }
}
