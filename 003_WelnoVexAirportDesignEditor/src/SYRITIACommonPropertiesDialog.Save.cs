/*
 * Writes the dialog's entries back into the scenery object being edited, then redraws the
 * selection and marks the project changed. The save button checks the entries, calls
 * SaveProperties, redraws every selected shape with its child items and closes; cancel and hide
 * only put back ILS items that were taken off on load. SaveProperties first writes the fields
 * every object shares, then picks a per-type writer by shapeType. Most writers read a control and
 * pass the object's current value alongside it to V. Several share helpers such as SavePlacement,
 * SaveFuel, Point and Closed. The writers rely on state the loaders set: sceneryObject, shapeType,
 * runway, itemsOnLoad and the runway start records.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using ShapeType = WelnoVex.AirportDesignEditor.Enumerations.ShapeType;

namespace WelnoVex.AirportDesignEditor {
    /// <summary>The save path: each loader's fields written back into the object it loaded them from.</summary>
    public partial class SYRITIACommonPropertiesDialog {
        /// <summary>
        /// Multiplier from meters to feet. SaveGuide multiplies by it; other writers divide by the
        /// literal, at their own precision, to go from feet to meters.
        /// </summary>
        private const double FeetPerMeter = 3.2808399;

        /// <summary>
        /// Nothing is written unless every entry passes EntriesAreValid. Saving comes before
        /// drawing, so each selected shape and each of its child items is redrawn with its new
        /// values; only then is the project marked dirty and the dialog closed with OK.
        /// </summary>
        private void onSaveButtonClick(object sender, EventArgs e) {
            if (!EntriesAreValid()) return;
            SaveProperties();
            foreach (SYRITIAShapeBase shape in G.Selection.Items) {
                shape.Draw(DrawType.Normal);
                foreach (SYRITIAShapeBase node in shape.Items) node.Draw(DrawType.Normal);
            }
            G.ProjectIsDirty = true;
            CloseDialog(DialogResult.OK);
        }

        private void cancelButtonClick(object sender, EventArgs e) {
            // LoadIls empties the ILS's items and SaveIls puts them back. On cancel no save ran,
            // so an empty list is refilled from itemsOnLoad. The count check stops the items from
            // being added a second time when they are already there.
            if (shapeType == ShapeType.Ils && sceneryObject.Items.Count == 0) sceneryObject.Items.AddRange(itemsOnLoad);
            CloseDialog(DialogResult.Cancel);
        }

        /// <summary>
        /// Hiding is handled exactly like a cancel, so the ILS items are restored the same way.
        /// </summary>
        private void hideButton_Click(object sender, EventArgs e) => cancelButtonClick(sender, e);

        /// <summary>The dialog is made once and reused, so closing only hides it.</summary>
        private void CloseDialog(DialogResult result) {
            // For a modal dialog, setting DialogResult ends ShowDialog and hides the form. A
            // modeless one is hidden directly, so the same instance can be shown again.
            if (Modal) DialogResult = result;
            else Hide();
        }

        /// <summary>Writes every shown value back; the reverse of Loader and its per-type loaders.</summary>
        public void SaveProperties() {
            // Comment, skip-compile flag and position are written for every object type before the
            // per-type writer runs. The lock is written only while its box is enabled. The
            // position is written only when editing it was allowed and the coordinate boxes are
            // shown.
            SceneryBase so = sceneryObject;
            so.Comment = comment.Text;
            if (userLock.Enabled) so.LockStatus = userLock.Checked ? LockStatus.Locked : LockStatus.Unlocked;
            so.ForceSkipCompile = forceSkipCompile.Checked;
            // Point keeps the old position when either box fails to parse. The position is set
            // here, ahead of the switch, so SaveIls can start a newly made glideslope or DME from
            // the updated position.
            if (editPosition.Checked && latitude.Visible) so.Position = Point(latitude.Text, longitude.Text, so.Position);
            // A loader that returned early (an effect without an effects list, an orphan ILS) added no tab: its fields hold nothing of this object.
            if (tabControl.TabPages.Count == 0) return;
            // Each case hands off to the writer for the shape being edited. Tower and Vertex need
            // only their altitude, and Vertex skips even that when the box is read-only.
            switch (shapeType) {
                case ShapeType.Guide: SaveGuide(); break;
                case ShapeType.Image: SaveImage(); break;
                case ShapeType.Apron: SaveApron(); break;
                case ShapeType.Airport: SaveAirport(); break;
                case ShapeType.EdgeLights: SaveApronEdgeLights(); break;
                case ShapeType.Fence: SaveFence(); break;
                case ShapeType.Helipad: SaveHelipad(); break;
                case ShapeType.Ils: SaveIls(); break;
                case ShapeType.Jetway: SaveJetway(); break;
                case ShapeType.Ndb: SaveNdb(); break;
                // With several shapes selected, the parking fields go into every selected object
                // that is a TaxiwayParking; OfType skips the rest. With one shape, the edited
                // object itself is cast and written.
                case ShapeType.Parking: foreach (var p in G.Selection.MultipleSelected ? G.Selection.Items.Select(i => i.SceneryObject).OfType<TaxiwayParking>().ToArray() : new[] { (TaxiwayParking)so }) SaveParking(p); break;
                case ShapeType.Runway: SaveRunway(); break;
                case ShapeType.Start: SaveStart(); break;
                // Taxi paths follow the same rule, with the selected paths coming from
                // SelectedPaths.
                case ShapeType.Taxipath: foreach (var p in G.Selection.MultipleSelected ? SelectedPaths().ToArray() : new[] { (TaxiwayPath)so }) SaveTaxipath(p); break;
                case ShapeType.TaxiPoint: SaveTaxiPoint(); break;
                case ShapeType.Taxisign: SaveTaxisign(); break;
                case ShapeType.Tower: so.Altitude = V(altitude.Text, so.Altitude); break;
                case ShapeType.Vor: SaveVor(); break;
                case ShapeType.Tacan: SaveTacan(); break;
                case ShapeType.ExclusionRectangle: SaveExclusionRectangle(); break;
                case ShapeType.FuelTrigger: SaveFuelTrigger(); break;
                case ShapeType.Windsock: SaveWindsock(); break;
                case ShapeType.Beacon: SaveBeacon(); break;
                case ShapeType.Effect: SaveEffect(); break;
                case ShapeType.LibraryObject: SaveLibraryObject(); break;
                case ShapeType.Marker: SaveMarker(); break;
                case ShapeType.ShapePoly: SaveShapePoly(); break;
                case ShapeType.ShapeVector: SaveShapeVector(); break;
                case ShapeType.Waypoint: SaveWaypoint(); break;
                case ShapeType.GenericBuilding: SaveGenericBuilding(); break;
                case ShapeType.Vertex: if (!altitude.ReadOnly) so.Altitude = V(altitude.Text, so.Altitude); break;
            }
        }

        /// <summary>
        /// Both coordinates must parse for the point to change, so a valid latitude with a bad
        /// longitude still returns the old point. The &amp;&amp; skips the longitude parse once the
        /// latitude fails. Latitude takes N/S with a limit of 90, longitude E/W with 180.
        /// </summary>
        private static FSPoint Point(string latitude, string longitude, FSPoint old) {
            double lat, lon;
            return TryParseCoordinate(latitude, 'N', 'S', 90, out lat) && TryParseCoordinate(longitude, 'E', 'W', 180, out lon) ? new FSPoint(lat, lon) : old;
        }

        /// <summary>The placement values that library objects, effects, beacons and windsocks share.</summary>
        private void SavePlacement(SceneryObject s, ComboBox complexity, CheckBox agl, NumericUpDown bank, NumericUpDown pitch, bool flags, params CheckBox[] noFlags) {
            // A null agl box means the caller has no altitude either, so IsAGL and Altitude are
            // both left alone. A null bank box likewise skips the pitch. The noFlags boxes must
            // come in the order autogen suppress, crash, fog, shadow.
            s.ImageComplexity = V(complexity.SelectedItem, s.ImageComplexity);
            if (agl != null) { s.IsAGL = agl.Checked; s.Altitude = V(altitude.Text, s.Altitude); }
            s.Heading = V(Num(heading), s.Heading);
            if (bank != null) { s.Bank = V(Num(bank), s.Bank); s.Pitch = V(Num(pitch), s.Pitch); }
            // Callers make flags depend on FSEnvironment.TargetVersion. When it is false, the four
            // boxes are not read and the object keeps its flag values.
            if (!flags) return;
            s.NoAutogenSuppress = noFlags[0].Checked;
            s.NoCrash = noFlags[1].Checked;
            s.NoFog = noFlags[2].Checked;
            s.NoShadow = noFlags[3].Checked;
        }

        private void SaveGuide() {
            var guide = (Guide)sceneryObject;
            // The box is multiplied by 1852 only for an approach guide, and then also by
            // FeetPerMeter in feet mode. A box value of 2 becomes 3704, or about 12152.2 in feet
            // mode. Other guides store the box as shown.
            double length = (double)guideLength.Value;
            if (guide.ApproachGuide) {
                length *= 1852.0;
                if (DefinedUnits.Dimension == DimensionUnits.Feet) length *= FeetPerMeter;
            }
            guide.Length = V(length, guide.Length);
            guide.Width = V(guideWidth.Value, guide.Width);
            guide.DisplayColor = guideColor.BackColor;
            guide.Heading = V(heading.Value, guide.Heading);
            // NoEndBars is the negation of the draw-end-bars box.
            guide.NoEndBars = !guidelineDrawEndBars.Checked;
        }

        private void SaveImage() {
            var image = (BackGroundImage)sceneryObject;
            // In feet mode the size boxes are divided by this factor to get meters: a height of
            // 100 stores about 30.48. Heading, filename and quality are not scaled.
            double factor = DefinedUnits.Dimension == DimensionUnits.Meters ? 1 : 3.2808399200439453;
            image.Heading = V(heading.Value, image.Heading);
            image.Filename = imageFilename.Text;
            image.Height = V((double)imageHeight.Value / factor, image.Height);
            image.Width = V((double)imageWidth.Value / factor, image.Width);
            image.Quality = V(imageQuality.Value, image.Quality);
        }

        private void SaveApron() {
            var apron = (Apron)sceneryObject;
            // Surface and the two draw flags are always written. Flatten, surface query and
            // altitude are written only when FSEnvironment.AirportIsSloped, so on a flat airport
            // they keep whatever they held.
            apron.Surface = V(apronSurface.SelectedItem, apron.Surface);
            apron.DrawDetail = apronDrawDetail.Checked;
            apron.DrawSurface = apronDrawSurface.Checked;
            if (!FSEnvironment.AirportIsSloped) return;
            apron.Flatten = V(apronFlatten.SelectedItem, apron.Flatten);
            apron.SurfaceQuery = V(apronSurfaceQuery.SelectedItem, apron.SurfaceQuery);
            apron.Altitude = V(apronAltitude.Text, apron.Altitude);
        }

        private void SaveMarker() {
            var m = (Marker)sceneryObject;
            // The ident is copied as typed, even when empty; type, altitude and heading go through
            // V with the marker's current values.
            m.Ident = markerIdent.Text;
            m.MarkerType = V(markerType.SelectedItem, m.MarkerType);
            m.Altitude = V(altitude.Text, m.Altitude);
            m.Heading = V(heading.Value, m.Heading);
        }

        private void SaveAirport() {
            var a = (Airport)sceneryObject;
            a.Altitude = V(altitude.Text, a.Altitude);
            a.ICAO = aptICAO.Text;
            a.Country = aptCountry.Text;
            a.State = aptState.Text;
            a.City = aptCity.Text;
            a.AirportName = aptName.Text;
            a.MagVar = V(aptMagVar.Value, a.MagVar);
            a.TrafficScalar = V(aptTrafficScalar.Value, a.TrafficScalar);
            a.AirportTestRadius = V(airportTestRadius.Value, a.AirportTestRadius);
            a.RegionID = airportRegionID.Text;
            // Fuel boxes are written into every Services item of the airport. Each one gets the
            // same thirteen values, passed in SaveFuel's order.
            foreach (Services s in a.Items.Where(i => i.Type == SceneryObjectType.Services))
                SaveFuel(s, av073, av087, av100, av130, av145, mogas, jet, jeta, jeta1, jetap, jetb, jet4, jet5);
            // The major and minor versions go to FSEnvironment.SceneryFile, not to the airport, so
            // they belong to the whole scenery file.
            FSEnvironment.SceneryFile.MajorVersion = V(majorVersion.Value, FSEnvironment.SceneryFile.MajorVersion);
            FSEnvironment.SceneryFile.MinorVersion = V(minorVersion.Value, FSEnvironment.SceneryFile.MinorVersion);
        }

        private void SaveApronEdgeLights() {
            // The edited object is a single light. Its Parent collection holds separation,
            // brightness and colour, so the change applies to every light in that collection. A
            // separation of 30 in feet mode stores 30 / 3.28084 ≈ 9.144.
            var lights = (ApronEdgeLightCollection)sceneryObject.Parent;
            double separation = (double)apronEdgeLightsSeparation.Value;
            if (DefinedUnits.Dimension == DimensionUnits.Feet) separation /= 3.28084;
            lights.Separation = V(separation, lights.Separation);
            lights.Brightness = V(apronEdgeLightsBrightness.Value, lights.Brightness);
            lights.LightsColor = apronEdgeLightsColor.BackColor;
        }

        private void SaveFence() {
            var f = (Fence)sceneryObject;
            // The fence type picks which GUID box is read: the blast box for FenceBlast, the
            // boundary box for every other fence type.
            f.Profile = V(f.Type == SceneryObjectType.FenceBlast ? blastFenceGuid.Text : boundaryFenceGuid.Text, f.Profile);
        }

        private void SaveHelipad() {
            var h = (Helipad)sceneryObject;
            h.Altitude = V(altitude.Text, h.Altitude);
            h.Heading = V(heading.Value, h.Heading);
            h.Surface = V(helipadSurface.SelectedItem, h.Surface);
            h.HelipadType = V(helipadType.SelectedItem, h.HelipadType);
            h.Width = V(helipadWidth.Value, h.Width);
            h.Length = V(helipadLength.Value, h.Length);
            // Closed and Transparent are copied straight from their check boxes.
            h.Closed = helipadClosed.Checked;
            h.Transparent = helipadTransparent.Checked;
        }

        /// <summary>LoadIls empties the ILS's items; they are put back, with the glideslope and DME as their check boxes now say.</summary>
        private void SaveIls() {
            // The ILS is stored as a Vor. Heading and altitude are written first, so a glideslope
            // or DME created below starts from the new altitude.
            var vor = (Vor)sceneryObject;
            vor.Heading = V(heading.Value, vor.Heading);
            vor.Altitude = V(altitude.Text, vor.Altitude);
            vor.Ident = ilsIdent.Text;
            // Category index 1 adds the prefix "CAT II " and index 2 adds "CAT III "; any other
            // index adds nothing. Index 2 with the name "27 ILS" gives "CAT III 27 ILS".
            vor.VorName = (ilsCatList.SelectedIndex == 1 ? "CAT II " : ilsCatList.SelectedIndex == 2 ? "CAT III " : string.Empty) + ilsName.Text;
            vor.Frequency = V(ilsFrequency.Text, vor.Frequency);
            vor.Backcourse = ilsHasBackCourse.Checked;
            vor.Range = V(ilsRange.Value, vor.Range);
            vor.Width = V(ilsBeamWidth.Value, vor.Width);
            // The list is rebuilt from what LoadIls took off, minus any glideslope and DME. Those
            // come back only through the setters below, when their boxes are checked, so an
            // unchecked box drops that part.
            vor.Items.Clear();
            vor.Items.AddRange(itemsOnLoad.Where(i => !(i is GlideSlope) && !(i is DME)));
            vor.GlideslopePresent = ilsHasGlideslope.Checked;
            if (vor.GlideslopePresent) {
                // The loaded glideslope object is reused if there was one; otherwise a new one
                // starts at the ILS's position and altitude. Either way it then takes the
                // coordinate, angle and altitude boxes, and Point leaves the starting position in
                // place when its boxes don't parse.
                var gs = itemsOnLoad.OfType<GlideSlope>().FirstOrDefault() ?? new GlideSlope { Position = vor.Position, Altitude = vor.Altitude };
                gs.Position = Point(ilsGlideSlopeLatitude.Text, ilsGlideSlopeLongitude.Text, gs.Position);
                gs.Pitch = V(Num(ilsGlideSlopeAngle), gs.Pitch);
                gs.Altitude = V(glideSlopeAltitude.Text, gs.Altitude);
                vor.Glideslope = gs;
            }
            vor.DmePresent = ilsHasDME.Checked;
            if (vor.DmePresent) {
                // The DME follows the same reuse-or-create rule as the glideslope, without an
                // angle.
                var dme = itemsOnLoad.OfType<DME>().FirstOrDefault() ?? new DME { Position = vor.Position, Altitude = vor.Altitude };
                dme.Position = Point(ilsDmeLatitude.Text, ilsDmeLongitude.Text, dme.Position);
                dme.Altitude = V(dmeAltitude.Text, dme.Altitude);
                vor.Dme = dme;
            }
        }

        private void SaveJetway() {
            var j = (Jetway)sceneryObject;
            j.Heading = V(heading.Value, j.Heading);
            j.GUID = V(jetwayGUID.Text, j.GUID);
            j.ImageComplexity = V(jetwayImageComplexity.SelectedItem, j.ImageComplexity);
            j.Scale = V(jetwayScale.Value, j.Scale);
        }

        private void SaveNdb() {
            var n = (Ndb)sceneryObject;
            n.Altitude = V(altitude.Text, n.Altitude);
            n.NdbType = V(ndbType.SelectedItem, n.NdbType);
            n.Frequency = V(ndbFrequency.Value, n.Frequency);
            n.Range = V(ndbRange.Value, n.Range);
            n.MagVar = V(ndbMagVar.Value, n.MagVar);
            // Region, ident and name are copied as typed. The remaining fields go through V with
            // the NDB's current values.
            n.Region = ndbRegion.Text;
            n.Ident = ndbIdent.Text;
            n.NdbName = ndbName.Text;
        }

        private void SaveTacan() {
            var t = (Tacan)sceneryObject;
            t.Altitude = V(altitude.Text, t.Altitude);
            // The channel is stored as the typed text.
            t.Channel = tacanChannel.Text;
            t.Range = V(tacanRange.Value, t.Range);
            t.MagVar = V(tacanMagVar.Value, t.MagVar);
            t.Region = tacanRegionID.Text;
            t.TacanIdent = tacanIdent.Text;
            t.TacanName = tacanName.Text;
            t.DMEOnly = tacanDmeOnly.Checked;
        }

        private void SaveVor() {
            var v = (Vor)sceneryObject;
            v.Altitude = V(altitude.Text, v.Altitude);
            v.VorType = V(vorType.SelectedItem, v.VorType);
            v.Frequency = V(vorFrequency.Value, v.Frequency);
            v.Range = V(vorRange.Value, v.Range);
            v.MagVar = V(vorMagVar.Value, v.MagVar);
            v.RegionID = vorRegionID.Text;
            v.Ident = vorIdent.Text;
            v.VorName = vorName.Text;
            v.DmeOnly = dmeOnly.Checked;
            // DME presence is true for either the DME-only choice or the VOR-and-DME choice; only
            // the first also sets DmeOnly.
            v.DmePresent = dmeOnly.Checked || vorAndDme.Checked;
        }

        /// <summary>Blank fields (a multiple selection that differs) leave each parking's own value.</summary>
        private void SaveParking(TaxiwayParking p) {
            // Two unit settings apply here: tee offsets follow DefinedUnits.Dimension, while the
            // radius follows DefinedUnits.Parking.
            bool feet = DefinedUnits.Dimension == DimensionUnits.Feet;
            p.Heading = V(Num(heading), p.Heading);
            p.ParkingName = V(parkingName.SelectedItem, p.ParkingName);
            // A parking number is written only for a single selection, so a multiple edit never
            // gives every parking the same number.
            if (!G.Selection.MultipleSelected) p.Number = V(parkingNumber.Value, p.Number);
            p.ParkingType = V(parkingType.SelectedItem, p.ParkingType);
            p.Pushback = V(parkingPushbackDirection.SelectedItem, p.Pushback);
            // Num yields null or a boxed decimal, as the cast shows, and null leaves the radius
            // alone. In feet, a radius of 65.6 stores 65.6 / 3.2808399 ≈ 20.0.
            object radius = Num(parkingRadius);
            if (radius != null) p.Radius = V((double)(decimal)radius / (DefinedUnits.Parking == ParkingUnits.Feet ? 3.2808399f : 1), p.Radius);
            // tee keeps a null from Num as null. Otherwise it turns the box value into meters in
            // feet mode, so 10 feet becomes about 3.048.
            Func<NumericUpDown, object> tee = n => Num(n) == null ? null : (object)((double)n.Value / (feet ? 3.28084 : 1));
            p.TeeOffset1 = V(tee(t1), p.TeeOffset1);
            p.TeeOffset2 = V(tee(t2), p.TeeOffset2);
            p.TeeOffset3 = V(tee(t3), p.TeeOffset3);
            p.TeeOffset4 = V(tee(t4), p.TeeOffset4);
            // In a multiple selection, an empty codes box leaves each parking's codes. With one
            // parking, an empty box clears them.
            if (codes.Text.Length > 0 || !G.Selection.MultipleSelected) p.AirlineCodes = codes.Text;
            // Altitude is written only on a sloped airport with the altitude box shown.
            if (FSEnvironment.AirportIsSloped && altitude.Visible) p.Altitude = V(altitude.Text, p.Altitude);
        }

        private void SaveRunway() {
            // Writes into the runway field rather than casting sceneryObject.
            Runway r = runway;
            r.Altitude = V(altitude.Text, r.Altitude);
            r.Heading = V(heading.Value, r.Heading);
            r.PrimaryRunwayNumber = V(runwayPrimaryNumber.SelectedItem, r.PrimaryRunwayNumber);
            r.PrimaryRunwayDesignator = V(runwayPrimaryDesignator.SelectedItem, r.PrimaryRunwayDesignator);
            r.SecondaryRunwayNumber = V(runwaySecondaryNumber.SelectedItem, r.SecondaryRunwayNumber);
            r.SecondaryRunwayDesignator = V(runwaySecondaryDesignator.SelectedItem, r.SecondaryRunwayDesignator);
            r.RunwaySurface = V(runwaySurface.SelectedItem, r.RunwaySurface);
            r.Transparent = runwaySurfaceTransparent.Checked;
            r.Width = V(runwayWidth.Value, r.Width);
            r.Length = V(runwayLength.Value, r.Length);
            // Closed folds each end's closed box into its takeoff and landing values.
            r.PrimaryTakeoff = Closed(runwayPrimaryTakeoff, runwayPrimaryTakeoffClosed, r.PrimaryTakeoff);
            r.PrimaryLanding = Closed(runwayPrimaryLanding, runwayPrimaryLandingClosed, r.PrimaryLanding);
            r.SecondaryTakeoff = Closed(runwaySecondaryTakeoff, runwaySecondaryTakeOffClosed, r.SecondaryTakeoff);
            r.SecondaryLanding = Closed(runwaySecondaryLanding, runwaySecondaryLandingClosed, r.SecondaryLanding);
            r.PrimaryPattern = V(runwayPrimaryPattern.SelectedItem, r.PrimaryPattern);
            r.SecondaryPattern = V(runwaySecondaryPattern.SelectedItem, r.SecondaryPattern);
            r.PatternAltitude = V(runwayPatternAltituce.Value, r.PatternAltitude);
            // Start records held for each runway end, when present, take the new number and
            // designator so they keep matching the runway.
            if (primaryRunwayStart != null) { primaryRunwayStart.RunwayNumber = r.PrimaryRunwayNumber; primaryRunwayStart.RunwayDesignator = r.PrimaryRunwayDesignator; }
            if (secondaryRunwayStart != null) { secondaryRunwayStart.RunwayNumber = r.SecondaryRunwayNumber; secondaryRunwayStart.RunwayDesignator = r.SecondaryRunwayDesignator; }

            // Active flags are written for every approach light, VASI, extension and offset
            // threshold. Their detail fields are written further down whether or not they are
            // active.
            r.PrimaryApproachLights.Active = gotRunwayPrimaryApproachLights.Checked;
            r.SecondaryApproachLights.Active = gotRunwaySecondaryApproachLights.Checked;
            r.PrimaryLeftVasi.Active = gotRunwayPrimaryLeftVasi.Checked;
            r.PrimaryRightVasi.Active = gotRunwayPrimaryRightVasi.Checked;
            r.SecondaryLeftVasi.Active = gotRunwaySecondaryLeftVasi.Checked;
            r.SecondaryRightVasi.Active = gotRunwaySecondaryRightVasi.Checked;
            r.PrimaryExtension.Active = gotRunwayPrimaryExtension.Checked;
            // The overrun/blastpad choice is read only for an active extension; an inactive one
            // keeps its previous type.
            if (r.PrimaryExtension.Active) r.PrimaryExtension.ExtensionType = runwayPrimaryOverrunSelected.Checked ? RunwayExtensionType.Overrun : RunwayExtensionType.Blastpad;
            r.SecondaryExtension.Active = gotRunwaySecondaryExtension.Checked;
            if (r.SecondaryExtension.Active) r.SecondaryExtension.ExtensionType = runwaySecondaryOverrunSelected.Checked ? RunwayExtensionType.Overrun : RunwayExtensionType.Blastpad;
            r.PrimaryOffsetThreshold.Active = gotRunwayPrimaryOffsetThreshold.Checked;
            r.SecondaryOffsetThreshold.Active = gotRunwaySecondaryOffsetThreshold.Checked;

            var m = r.Markings;
            // Each marking flag is copied straight from its box.
            m.AlternateThreshold = runwayAlternateThreshold.Checked; m.AlternateTouchdown = runwayAlternateTouchdown.Checked;
            m.AlternateFixedDistance = runwayAlternateFixedDistance.Checked; m.AlternatePrecision = runwayAlternatePrecision.Checked;
            m.LeadingZeroIdent = runwayLeadingZeroIndent.Checked; m.NoThresholdEndArrows = runwayNoThresholdEndArrows.Checked;
            m.Edges = runwayEdges.Checked; m.Threshold = runwayThreshold.Checked; m.FixedDistance = runwayFixedDistance.Checked;
            m.Touchdown = runwayTouchdown.Checked; m.Dashes = runwayDashes.Checked; m.Ident = runwayIdent.Checked;
            m.Precision = runwayPrecision.Checked; m.EdgePavement = runwayEdgePavement.Checked; m.SingleEnd = runwaySingleEnd.Checked;
            m.PrimaryClosed = runwayPrimaryClosed.Checked; m.SecondaryClosed = runwaySecondaryClosed.Checked;
            m.PrimaryStol = runwayPrimaryStol.Checked; m.SecondaryStol = runwaySecondaryStol.Checked;
            r.PrimaryMarkingBias = V(runwayPrimaryMarkingBias.Value, r.PrimaryMarkingBias);
            r.SecondaryMarkingBias = V(runwaySecondaryMarkingBias.Value, r.SecondaryMarkingBias);

            r.Lighting.EdgeLights = V(runwayEdgeLights.SelectedItem, r.Lighting.EdgeLights);
            r.Lighting.CenterLights = V(runwayCenterLights.SelectedItem, r.Lighting.CenterLights);
            r.Lighting.CenterRed = runwayCenterRedLights.Checked;
            SaveApproachLights(r.PrimaryApproachLights, runwayPrimaryApproachLightsType, runwayPrimaryEndLights, runwayPrimaryREIL, runwayPrimaryTouchdownLights, runwayPrimaryStrobeCount);
            SaveApproachLights(r.SecondaryApproachLights, runwaySecondaryApproachLightsType, runwaySecondaryEndLights, runwaySecondaryREIL, runwaySecondaryTouchdownLights, runwaySecondaryStrobeCount);

            r.PrimaryExtension.Length = V(runwayPrimaryOverrunLength.Value, r.PrimaryExtension.Length);
            r.PrimaryOffsetThreshold.Length = V(runwayPrimaryOffsetThresholdLength.Value, r.PrimaryOffsetThreshold.Length);
            r.SecondaryExtension.Length = V(runwaySecondaryOverrunLength.Value, r.SecondaryExtension.Length);
            r.SecondaryOffsetThreshold.Length = V(runwaySecondaryOffsetThresholdLength.Value, r.SecondaryOffsetThreshold.Length);
            // Each VASI reads its own five boxes. Only the Z bias call is given the runway end;
            // the X bias call gets the runway alone.
            SaveVasi(r, r.PrimaryLeftVasi, RunwayEnd.Primary, runwayPrimaryLeftVasiType, runwayPrimaryLeftVasiBiasX, runwayPrimaryLeftVasiBiasZ, runwayPrimaryLeftVasiSpacing, runwayPrimaryLeftVasiPitch);
            SaveVasi(r, r.PrimaryRightVasi, RunwayEnd.Primary, runwayPrimaryRightVasiType, runwayPrimaryRightVasiBiasX, runwayPrimaryRightVasiBiasZ, runwayPrimaryRightVasiSpacing, runwayPrimaryRightVasiPitch);
            SaveVasi(r, r.SecondaryLeftVasi, RunwayEnd.Secondary, runwaySecondaryLeftVasiType, runwaySecondaryLeftVasiBiasX, runwaySecondaryLeftVasiBiasZ, runwaySecondaryLeftVasiSpacing, runwaySecondaryLeftVasiPitch);
            SaveVasi(r, r.SecondaryRightVasi, RunwayEnd.Secondary, runwaySecondaryRightVasiType, runwaySecondaryRightVasiBiasX, runwaySecondaryRightVasiBiasZ, runwaySecondaryRightVasiSpacing, runwaySecondaryRightVasiPitch);
        }

        /// <summary>A closed box turns YES into YesClosed; an open box turns a closed value back into YES.</summary>
        private static YesNo Closed(ComboBox combo, CheckBox closed, YesNo old) {
            // YES with the box checked gives YesClosed. YesClosedMarked with the box unchecked
            // gives YES, and with it checked stays YesClosedMarked. Any other value, such as NO,
            // is returned as chosen.
            YesNo v = V(combo.SelectedItem, old);
            if (closed.Checked && v == YesNo.YES) return YesNo.YesClosed;
            if (!closed.Checked && (v == YesNo.YesClosed || v == YesNo.YesClosedMarked)) return YesNo.YES;
            return v;
        }

        private static void SaveApproachLights(ApproachLight a, ComboBox type, CheckBox end, CheckBox reil, CheckBox touchdown, NumericUpDown strobes) {
            a.LightType = V(type.SelectedItem, a.LightType);
            a.EndLights = end.Checked;
            a.REIL = reil.Checked;
            a.Touchdown = touchdown.Checked;
            a.StrobeCount = V(strobes.Value, a.StrobeCount);
        }

        private static void SaveVasi(Runway r, Vasi vasi, RunwayEnd end, ComboBox type, NumericUpDown x, NumericUpDown z, NumericUpDown spacing, NumericUpDown pitch) {
            vasi.VasiType = V(type.SelectedItem, vasi.VasiType);
            vasi.BiasX = V(U.EdgeOffset2BiasX(r, (double)x.Value), vasi.BiasX);
            vasi.BiasZ = V(U.ThresholdOffset2BiasZ(r, end, (double)z.Value), vasi.BiasZ);
            vasi.Spacing = V(spacing.Value, vasi.Spacing);
            vasi.Pitch = V(pitch.Value, vasi.Pitch);
        }

        private void SaveStart() {
            var s = (Start)sceneryObject;
            // Altitude is written only on sloped airports; heading, type and runway ident are
            // always written.
            if (FSEnvironment.AirportIsSloped) s.Altitude = V(altitude.Text, s.Altitude);
            s.Heading = V(heading.Value, s.Heading);
            s.StartType = V(startType.SelectedItem, s.StartType);
            s.RunwayNumber = V(startRunwayNumber.SelectedItem, s.RunwayNumber);
            s.RunwayDesignator = V(startRunwayDesignator.SelectedItem, s.RunwayDesignator);
        }

        /// <summary>Blank or indeterminate fields (a multiple selection that differs) leave each path's own value.</summary>
        private void SaveTaxipath(TaxiwayPath tp) {
            // The type is written first because the branch below tests the new value. A runway
            // path with its ID box shown takes number and designator from the typed ident. Any
            // other path takes the designator index, but only when one is selected, since
            // SelectedIndex is -1 when nothing is selected.
            tp.PathType = V(taxipathType.SelectedItem, tp.PathType);
            if (tp.PathType == TaxiPathType.Runway && taxipathRunwayID.Visible) SetPathRunway(tp, taxipathRunwayID.Text);
            else if (taxipathDesignator.SelectedIndex >= 0) tp.TaxiNameIndex = taxipathDesignator.SelectedIndex;
            tp.Surface = V(taxipathSurface.SelectedItem, tp.Surface);
            tp.Width = V(Num(taxipathWidth), tp.Width);
            tp.LeftEdge = V(taxipathLeftEdgeLine.SelectedItem, tp.LeftEdge);
            tp.LeftEdgeLighted = Check(taxipathLeftEdgeLights, tp.LeftEdgeLighted);
            tp.CenterLine = Check(taxipathCenterLine, tp.CenterLine);
            tp.CenterLineLighted = Check(taxipathCenterLights, tp.CenterLineLighted);
            tp.RightEdge = V(taxipathRightEdgeLine.SelectedItem, tp.RightEdge);
            tp.RightEdgeLighted = Check(taxipathRightEdgeLights, tp.RightEdgeLighted);
            tp.DrawSurface = Check(taxipathDrawSurface, tp.DrawSurface);
            tp.DrawDetail = Check(taxipathDrawDetail, tp.DrawDetail);
            // Flatten and surface query are written only on sloped airports.
            if (FSEnvironment.AirportIsSloped) {
                tp.Flatten = V(taxipathFlatten.SelectedItem, tp.Flatten);
                tp.SurfaceQuery = V(taxipathSurfaceQuery.SelectedItem, tp.SurfaceQuery);
            }
            // The display colour is written unconditionally, so in a multiple selection every path
            // gets this colour.
            tp.DrawColor = linkDisplayColor.BackColor;
        }

        /// <summary>The runway ident shown ("09L", or "R09L" as the runway list gives it) becomes the path's number and designator.</summary>
        private static void SetPathRunway(TaxiwayPath tp, string id) {
            // Trimming and then dropping a leading R before a digit turns " R09L" into "09L". "RW"
            // stays as it is because its second character is not a digit.
            id = id.Trim();
            if (id.Length > 1 && id[0] == 'R' && char.IsDigit(id[1])) id = id.Substring(1);
            // Every runway of the current airport is checked with no early exit, so a later match
            // overwrites an earlier one. With no match, the path keeps its number and designator.
            foreach (Runway r in FSEnvironment.CurrentAirport.Items.OfType<Runway>()) {
                if (r.PrimaryRunwayID == id) { tp.RunwayNumber = r.PrimaryRunwayNumber; tp.RunwayDesignator = r.PrimaryRunwayDesignator; }
                else if (r.SecondaryRunwayID == id) { tp.RunwayNumber = r.SecondaryRunwayNumber; tp.RunwayDesignator = r.SecondaryRunwayDesignator; }
            }
        }

        private void SaveTaxiPoint() {
            var point = (TaxiwayPoint)sceneryObject;
            point.PointType = V(taxipointType.SelectedItem, point.PointType);
            point.Orientation = V(taxipointOrientation.SelectedItem, point.Orientation);
            // The point's altitude is written only on sloped airports.
            if (FSEnvironment.AirportIsSloped) point.Altitude = V(altitude.Text, point.Altitude);
        }

        private void SaveTaxisign() {
            var sign = (TaxiwaySign)sceneryObject;
            sign.Heading = V(heading.Value, sign.Heading);
            sign.Size = V(taxisignSize.SelectedItem, sign.Size);
            sign.Justification = V(taxisignJustification.SelectedItem, sign.Justification);
            sign.Label = taxisignLabel.Text;
            // On a sloped airport, altitude, AGL, bank, pitch and both clamp settings come from
            // G.SlopedSignProperties, not from boxes in this dialog.
            if (!FSEnvironment.AirportIsSloped) return;
            sign.Altitude = G.SlopedSignProperties.Altitude;
            sign.IsAGL = G.SlopedSignProperties.AltitudeIsAgl;
            sign.Bank = G.SlopedSignProperties.Bank;
            sign.ClampBank = G.SlopedSignProperties.ClampBank;
            sign.Pitch = G.SlopedSignProperties.Pitch;
            sign.ClampPitch = G.SlopedSignProperties.ClampPitch;
        }

        private void SaveExclusionRectangle() {
            var r = (ExclusionRectangle)sceneryObject;
            r.ExcludeAll = excludeAll.Checked;
            // With ExcludeAll on, the individual exclusions are not read and keep their previous
            // values.
            if (r.ExcludeAll) return;
            r.ExcludeBeacons = excludeBeacons.Checked;
            r.ExcludeEffects = excludeEffects.Checked;
            r.ExcludeExtrusionBridges = excludeExtrusionBridges.Checked;
            r.ExcludeGenericBuildings = excludeGNB.Checked;
            r.ExcludeLibraryObjects = excludeLibraryObjects.Checked;
            r.ExcludeTaxiwaySigns = excludeTaxisigns.Checked;
            r.ExcludeTriggers = excludeTriggers.Checked;
            r.ExcludeWindsocks = excludeWindsocks.Checked;
        }

        private void SaveFuelTrigger() {
            var s = (SceneryObject)sceneryObject;
            // A fuel trigger has no AGL, bank or pitch boxes, so only complexity and heading go
            // through SavePlacement. The four flags are added unless the target is FS98.
            SavePlacement(s, fuelTriggerImageComplexity, null, null, null, FSEnvironment.TargetVersion != FSVersion.FS98, fuelTriggerNoAutogenSuppressCheckBox,
                fuelTriggerNoCrashDetectCheckBox, fuelTriggerNoFogCheckBox, fuelTriggerNoShadowCheckBox);
            // Expects the first item to be a Trigger whose own first item is the FuelTrigger; any
            // other layout makes a cast or an index fail.
            SaveFuel((FuelTrigger)((Trigger)s.Items[0]).Items[0], fuelTriggerAv073, fuelTriggerAv087, fuelTriggerAv100, fuelTriggerAv130,
                fuelTriggerAv145, fuelTriggerMogas, fuelTriggerJet, fuelTriggerJetA, fuelTriggerJetA1, fuelTriggerJetAP, fuelTriggerJetB,
                fuelTriggerJet4, fuelTriggerJet5);
        }

        /// <summary>Writes the fuel boxes, given in the order AV073 to JET5, into the fuels.</summary>
        private static void SaveFuel(Services f, params ComboBox[] b) {
            // b must hold thirteen boxes in this order; fewer make an index fail.
            f.AV073 = V(b[0].SelectedItem, f.AV073); f.AV087 = V(b[1].SelectedItem, f.AV087); f.AV100 = V(b[2].SelectedItem, f.AV100);
            f.AV130 = V(b[3].SelectedItem, f.AV130); f.AV145 = V(b[4].SelectedItem, f.AV145); f.MOGAS = V(b[5].SelectedItem, f.MOGAS);
            f.JET = V(b[6].SelectedItem, f.JET); f.JETA = V(b[7].SelectedItem, f.JETA); f.JETA1 = V(b[8].SelectedItem, f.JETA1);
            f.JETAP = V(b[9].SelectedItem, f.JETAP); f.JETB = V(b[10].SelectedItem, f.JETB); f.JET4 = V(b[11].SelectedItem, f.JET4);
            f.JET5 = V(b[12].SelectedItem, f.JET5);
        }

        private void SaveWindsock() {
            var s = (SceneryObject)sceneryObject;
            SavePlacement(s, windsockImageComplexity, windsockIsAgl, windsockBank, windsockPitch, FSEnvironment.TargetVersion != FSVersion.FS9, windsockNoAutogenSuppressCheckBox,
                windsockNoCrashDetectCheckBox, windsockNoFogCheckBox, windsockNoShadowCheckBox);
            // The last Windsock among the items is edited; without one, only the placement is
            // saved. The colours are stored as the pickers' selected text.
            var w = s.Items.OfType<Windsock>().LastOrDefault();
            if (w == null) return;
            w.PoleColor = windsockPoleColorPicker.SelectedText;
            w.SockColor = windsockSockColorPicker.SelectedText;
            w.PoleHeight = V(windsockPoleHeight.Value, w.PoleHeight);
            w.SockLength = V(windsockSockLength.Value, w.SockLength);
            w.Lighted = windsockLighted.Checked;
        }

        private void SaveBeacon() {
            var s = (SceneryObject)sceneryObject;
            SavePlacement(s, beaconImageComplexity, beaconAGL, beaconBank, beaconPitch, FSEnvironment.TargetVersion != FSVersion.FS9, beaconNoAutogenSuppressCheckBox,
                beaconNoCrashDetectCheckBox, beaconNoFogCheckBox, beaconNoShadowCheckBox);
            // As with windsocks, the last Beacon among the items gets the type and base type;
            // without one, only the placement is saved.
            var b = s.Items.OfType<Beacon>().LastOrDefault();
            if (b == null) return;
            b.Beacon_Type = V(beaconType.SelectedItem, b.Beacon_Type);
            b.BeaconBase_Type = V(beaconBaseType.SelectedItem, b.BeaconBase_Type);
        }

        private void SaveEffect() {
            var s = (SceneryObject)sceneryObject;
            SavePlacement(s, effectImageComplexity, effectAGL, effectBank, effectPitch, FSEnvironment.TargetVersion != FSVersion.FS9, effectNoAutogenSuppressCheckBox,
                effectNoCrashDetectCheckBox, effectNoFogCheckBox, effectNoShadowCheckBox);
            // The last Effect among the items is edited. Its parameters are copied as plain text.
            var ef = s.Items.OfType<Effect>().LastOrDefault();
            if (ef == null) return;
            ef.EffectName = V(effectType.SelectedItem, ef.EffectName);
            ef.EffectParameters = effectParms.Text;
        }

        private void SaveLibraryObject() {
            var s = (SceneryObject)sceneryObject;
            SavePlacement(s, libraryObjectImageComplexity, libraryObjectAltitudeIsAgl, libraryObjectBank, libraryObjectPitch, FSEnvironment.TargetVersion != FSVersion.FS98,
                libObjNoAutogenSuppressCheckBox, libObjNoCrashDetectCheckBox, libObjNoFogCheckBox, libObjNoShadowCheckBox);
            var lib = s.Items.OfType<LibraryObject>().LastOrDefault();
            if (lib == null) return;
            lib.Scale = V(libraryObjectScale.Value, lib.Scale);
            Guid guid;
            // The GUID changes only when the text parses, so an incomplete entry keeps the old
            // GUID.
            if (Guid.TryParse(libraryObjectGuid.Text, out guid)) lib.GUID = guid;
        }

        private void SaveShapePoly() {
            var sh = (ShapePoly)sceneryObject;
            sh.Altitude = V(altitude.Text, sh.Altitude);
            // Altitude is always saved. An FS9 target stops there, leaving type, tag and point
            // editing untouched.
            if (FSEnvironment.TargetVersion == FSVersion.FS9) return;
            string[] type;
            // The type is set only when the chosen name is a key in polyTypes. Its code name is
            // the first entry of the mapped array.
            if (shapePolyType.SelectedItem != null && polyTypes.TryGetValue((string)shapePolyType.SelectedItem, out type)) {
                sh.Type = (string)shapePolyType.SelectedItem;
                sh.TypeCodeName = type[0];
            }
            sh.TagName = V(shapePolyTag.SelectedItem, sh.TagName);
            sh.EditIndividualPoints = editIndividualPoints.Checked;
        }

        private void SaveShapeVector() {
            var sh = (ShapeVector)sceneryObject;
            // Only type and tag are written for a vector.
            sh.Type = V(shapeVectorType.SelectedItem, sh.Type);
            sh.TagName = V(shapeVectorTag.SelectedItem, sh.TagName);
        }

        private void SaveWaypoint() {
            var w = (Waypoint)sceneryObject;
            w.WaypointType = V(waypointType.SelectedItem, w.WaypointType);
            w.WaypointIdent = waypointIdent.Text;
            w.MagVar = V(waypointMagVar.Value, w.MagVar);
            w.Region = waypointRegion.Text;
        }

        private void SaveGenericBuilding() {
            var g = (SceneryObject)sceneryObject;
            SavePlacement(g, genericBuildingImageComplexity, null, null, null, FSEnvironment.TargetVersion != FSVersion.FS9, gnbNoAutogenSuppressCheckBox,
                gnbNoCrashDetectCheckBox, gnbNoFogCheckBox, gnbNoShadowCheckBox);
            // Expects the building to be the first item. SizeX and SizeZ are set by reflection on
            // its runtime type, and ?. skips a type that lacks either property. Convert.ChangeType
            // turns the decimal box value into whatever type the property has.
            SceneryBase building = g.Items[0];
            foreach (var size in new[] { Tuple.Create("SizeX", genericBuildingWidth), Tuple.Create("SizeZ", genericBuildingLength) }) {
                var property = building.GetType().GetProperty(size.Item1);
                property?.SetValue(building, Convert.ChangeType(size.Item2.Value, property.PropertyType));
            }
        }
    }
}
