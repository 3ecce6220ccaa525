/*
 * Handles the common properties dialog's control events: colour buttons, taxi path types, parking
 * airline codes, runway end pairing, ILS and navaid defaults, background image sizing, library
 * object and thumbnail files, and the taxi sign label editor. Most handlers only change the
 * dialog's controls. A few act at once on objects, global state or files: reversing path ends,
 * marking the airport sloped, editing the sloped sign values, and copying thumbnails. They share
 * state of the partial class, such as sceneryObject, the loading flag, lastFolder, mruList and
 * imageAspectRatio.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor {
    /// <summary>The handlers the designer code wires.</summary>
    public partial class SYRITIACommonPropertiesDialog {
        /// <summary>
        /// This is set while KeepAspect writes the other size box. That box's ValueChanged handler
        /// then returns at once instead of writing back to the first box.
        /// </summary>
        private bool resizingImage;

        private void PickColor(Button button) {
            // The colour dialog opens at the button's current colour. The button's BackColor holds
            // the chosen colour and changes only on OK.
            colorDialog1.Color = button.BackColor;
            if (colorDialog1.ShowDialog(this) == DialogResult.OK) button.BackColor = colorDialog1.Color;
        }

        private void apronEdgeLightsColor_Click(object sender, EventArgs e) => PickColor(apronEdgeLightsColor);
        private void guideColor_Click(object sender, EventArgs e) => PickColor(guideColor);

        private void linkDisplayColor_Click(object sender, EventArgs e) {
            PickColor(linkDisplayColor);
            // After a manual pick, the colour counts as the default only if it equals the path
            // type's default colour. That flag decides whether a later type change replaces the
            // colour.
            taxilinkColorIsDefault = LinkColorIsDefault(SelectedPathType(), linkDisplayColor.BackColor);
        }

        /// <summary>
        /// With no item selected, this falls back to loadedPathType. Otherwise the item text is
        /// parsed ignoring case and must name a TaxiPathType member.
        /// </summary>
        private TaxiPathType SelectedPathType() => taxipathType.SelectedItem == null ? loadedPathType : (TaxiPathType)Enum.Parse(typeof(TaxiPathType), (string)taxipathType.SelectedItem, true);

        private void OnSetDefaultLinkColorClick(object sender, EventArgs e) {
            linkDisplayColor.BackColor = DefaultLinkColor(SelectedPathType());
            taxilinkColorIsDefault = true;
        }

        /// <summary>A path whose colour was its type's default takes the new type's default colour.</summary>
        private void OnTaxipathTypeSelectedIndexChanged(object sender, EventArgs e) {
            // The handler does nothing when no type is chosen or the loaded object is not a
            // taxiway path.
            if (taxipathType.SelectedItem == null || !(sceneryObject is TaxiwayPath)) return;
            TaxiPathType type = SelectedPathType();
            if (taxilinkColorIsDefault) linkDisplayColor.BackColor = DefaultLinkColor(type);
            SetLinkColorDisplayBoxAccess(type);
            // The runway ID list applies only to a single selected runway path. Its items are
            // loaded just once, while the list is still empty.
            bool onRunway = type == TaxiPathType.Runway && !G.Selection.MultipleSelected;
            if (onRunway && taxipathRunwayID.Items.Count == 0 && currentObject is SYRITIATaxipath) LoadTaxipathRunwayIDs((SYRITIATaxipath)currentObject);
            taxipathRunwayID.Visible = taxipathRunwayIDLabel.Visible = onRunway;
            // Runway paths take no designator, so the box is disabled for them.
            taxipathDesignator.Enabled = type != TaxiPathType.Runway;
        }

        private void linkReverseDirection_Click(object sender, EventArgs e) {
            // With several objects selected, every selected path is reversed; otherwise only the
            // loaded path is. Ends are swapped on the path objects themselves, not in the dialog's
            // controls.
            foreach (TaxiwayPath tp in G.Selection.MultipleSelected ? SelectedPaths().ToArray() : new[] { (TaxiwayPath)sceneryObject }) {
                var start = tp.PathStart;
                tp.PathStart = tp.PathEnd;
                tp.PathEnd = start;
            }
        }

        private void OnSetPathPropertiesToFirstClick(object sender, EventArgs e) {
            // The controls are filled from the first selected path, and the multiple-selection
            // marker stays shown afterwards.
            LoadTaxipathSingleSelected();
            multipleSelection.Visible = true;
        }

        private void setParkingPropertiesToFirst_Click(object sender, EventArgs e) {
            // The first parking spot's values fill the controls, but its number is hidden from the
            // multiple-selection view.
            LoadParkingSingleSelect();
            parkingNumber.Visible = parkingNumberLabel.Visible = false;
            codes.BackColor = Color.White;
        }

        private void AddCode(string code) {
            // Codes are trimmed and upper-cased, so " baw" and "BAW" are the same code. A null or
            // blank code changes nothing, not even the recent list.
            code = (code ?? string.Empty).Trim().ToUpperInvariant();
            if (code.Length == 0) return;
            // The box text is split on commas, with empty entries dropped, so a code already
            // present is not added twice. The list is then written back joined by commas without
            // spaces.
            var list = codes.Text.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(c => c.Trim()).ToList();
            if (!list.Contains(code)) list.Add(code);
            codes.Text = string.Join(",", list);
            // The code moves to the top of the recent list, which keeps at most ten entries. An
            // eleventh entry pushes the oldest, at index 10, out.
            mruList.Remove(code);
            mruList.Insert(0, code);
            if (mruList.Count > 10) mruList.RemoveAt(10);
            mruAirlineList.Items.Clear();
            mruAirlineList.Items.AddRange(mruList.ToArray());
            // The combo is rebuilt from the list and shows the code just used.
            mruAirlineList.SelectedIndex = 0;
        }

        private void addAirlineCode_Click_1(object sender, EventArgs e) => AddCode(airlines.Text);
        private void addMRUCode_Click_1(object sender, EventArgs e) => AddCode(mruAirlineList.Text);

        /// <summary>Gate types hold no airline codes, as LoadParkingSingleSelect shows.</summary>
        private void parkingType_SelectedIndexChanged(object sender, EventArgs e) {
            string type = parkingType.SelectedItem as string;
            // Codes are enabled for every type except VDP_Gate and Gate_Ramp. With nothing
            // selected, type is null and codes stay enabled.
            bool codesAllowed = type != ParkingType.VDP_Gate.ToString() && type != ParkingType.Gate_Ramp.ToString();
            airlines.Enabled = mruAirlineList.Enabled = codes.Enabled = addAirlineCode.Enabled = addMRUCode.Enabled = codesAllowed;
        }

        private void blastFenceName_SelectedIndexChanged(object sender, EventArgs e) {
            // The selected item is a SYRITIAObjectDataSpec, and its GUID text fills the box beside
            // the name.
            if (blastFenceName.SelectedItem != null) blastFenceGuid.Text = ((SYRITIAObjectDataSpec)blastFenceName.SelectedItem).Guid;
        }

        private void boundaryFenceName_SelectedIndexChanged(object sender, EventArgs e) {
            if (boundaryFenceName.SelectedItem != null) boundaryFenceGuid.Text = ((SYRITIAObjectDataSpec)boundaryFenceName.SelectedItem).Guid;
        }

        private void editIndividualPoints_CheckedChanged(object sender, EventArgs e) {
            // Only for a ShapePoly does per-point editing lock the shared altitude box.
            if (shapeType == ShapeType.ShapePoly) altitude.ReadOnly = editIndividualPoints.Checked;
        }

        private void editPosition_CheckedChanged(object sender, EventArgs e) {
            // The latitude and longitude boxes are editable only while editPosition is checked.
            latitude.ReadOnly = longitude.ReadOnly = !editPosition.Checked;
        }

        private void excludeAll_CheckedChanged(object sender, EventArgs e) {
            // Checking excludeAll disables the eight individual exclusion boxes, and unchecking
            // enables them again. Their own checked states are left unchanged.
            foreach (var c in new[] { excludeBeacons, excludeEffects, excludeExtrusionBridges, excludeGNB, excludeLibraryObjects, excludeTaxisigns, excludeTriggers, excludeWindsocks })
                c.Enabled = !excludeAll.Checked;
        }

        /// <summary>
        /// Each group of approach light, VASI or offset threshold controls is usable only while its
        /// own checkbox is checked.
        /// </summary>
        private void gotRunwayPrimaryApproachLights_CheckedChanged(object sender, EventArgs e) => groupRunwayPrimaryApproachLights.Enabled = gotRunwayPrimaryApproachLights.Checked;
        private void gotRunwaySecondaryApproachLights_CheckedChanged(object sender, EventArgs e) => groupRunwaySecondaryApproachLights.Enabled = gotRunwaySecondaryApproachLights.Checked;
        private void gotRunwayPrimaryLeftVasi_CheckedChanged(object sender, EventArgs e) => groupRunwayPrimaryLeftVasi.Enabled = gotRunwayPrimaryLeftVasi.Checked;
        private void gotRunwayPrimaryRightVasi_CheckedChanged(object sender, EventArgs e) => groupRunwayPrimaryRightVasi.Enabled = gotRunwayPrimaryRightVasi.Checked;
        private void gotRunwaySecondaryLeftVasi_CheckedChanged(object sender, EventArgs e) => groupRunwaySecondaryLeftVasi.Enabled = gotRunwaySecondaryLeftVasi.Checked;
        private void gotRunwaySecondaryRightVasi_CheckedChanged(object sender, EventArgs e) => groupRunwaySecondaryRightVasi.Enabled = gotRunwaySecondaryRightVasi.Checked;
        private void gotRunwayPrimaryOffsetThreshold_CheckedChanged(object sender, EventArgs e) => groupRunwayPrimaryOffsetThreshold.Enabled = gotRunwayPrimaryOffsetThreshold.Checked;
        private void gotRunwaySecondaryOffsetThreshold_CheckedChanged(object sender, EventArgs e) => groupRunwaySecondaryOffsetThreshold.Enabled = gotRunwaySecondaryOffsetThreshold.Checked;

        private void gotRunwayPrimaryOverrun_CheckedChanged(object sender, EventArgs e) {
            groupRunwayPrimaryExtension.Enabled = gotRunwayPrimaryExtension.Checked;
            // When the extension is turned on with overrun not chosen, blast pad is selected. An
            // enabled extension group therefore has a type picked.
            if (gotRunwayPrimaryExtension.Checked && !runwayPrimaryOverrunSelected.Checked) runwayPrimaryBlastpadSelected.Checked = true;
        }

        private void gotRunwaySecondaryOverrun_CheckedChanged(object sender, EventArgs e) {
            groupRunwaySecondaryExtension.Enabled = gotRunwaySecondaryExtension.Checked;
            if (gotRunwaySecondaryExtension.Checked && !runwaySecondaryOverrunSelected.Checked) runwaySecondaryBlastpadSelected.Checked = true;
        }

        private void runwayPrimaryNumber_SelectedIndexChanged(object sender, EventArgs e) {
            // The primary end's number drives the other end. The selection is converted to a
            // RunwayNumber and passed as an int to getRunwayReciprocal.
            if (runwayPrimaryNumber.SelectedItem != null) getRunwayReciprocal((int)V(runwayPrimaryNumber.SelectedItem, RunwayNumber.None));
        }

        /// <summary>Left and right swap at the other end; any other designator is the same at both ends.</summary>
        private void runwayPrimaryDesignator_SelectedIndexChanged(object sender, EventArgs e) {
            // The secondary combo is set by the reciprocal's name, so its items must be the
            // RunwayDesignator names as ToString writes them.
            if (runwayPrimaryDesignator.SelectedItem != null)
                runwaySecondaryDesignator.SelectedItem = Runway.Reciprocal(V(runwayPrimaryDesignator.SelectedItem, RunwayDesignator.None)).ToString();
        }

        private void ilsHasGlideslope_CheckedChanged(object sender, EventArgs e) {
            ilsGlideSlopeGroup.Enabled = glideSlopeAltitude.Visible = glideSlopeAltitudeLabel.Visible = ilsHasGlideslope.Checked;
            // The glideslope takes the ILS object's position and altitude only while its latitude
            // box is empty. Coordinates already entered survive toggling the checkbox off and on.
            if (ilsHasGlideslope.Checked && ilsGlideSlopeLatitude.Text.Length == 0) {
                ilsGlideSlopeLatitude.Text = sceneryObject.Position.Latitude.Value;
                ilsGlideSlopeLongitude.Text = sceneryObject.Position.Longitude.Value;
                glideSlopeAltitude.Text = sceneryObject.Altitude.ToString();
            }
        }

        private void ilsHasDME_CheckedChanged(object sender, EventArgs e) {
            ilsDmeGroup.Enabled = dmeAltitude.Visible = dmeAltitudeLabel.Visible = ilsHasDME.Checked;
            // The DME uses the same defaulting: the ILS object's position and altitude fill it
            // only while its latitude box is empty.
            if (ilsHasDME.Checked && ilsDmeLatitude.Text.Length == 0) {
                ilsDmeLatitude.Text = sceneryObject.Position.Latitude.Value;
                ilsDmeLongitude.Text = sceneryObject.Position.Longitude.Value;
                dmeAltitude.Text = sceneryObject.Altitude.ToString();
            }
        }

        /// <summary>The default range is 40 NM, in the range control's unit (feet, metres or nautical miles).</summary>
        private static void SetDefaultRange(NumericUpDown range) {
            // With the Miles setting the value is 40 × 6076.12 = 243044.8, with Kilometers it is
            // 40 × 1852 = 74080, and otherwise it is 40. The value is clamped to the control's
            // range, because NumericUpDown throws on values outside it. A Maximum of 100000
            // therefore gives 100000.
            decimal nm = 40;
            decimal v = DefinedUnits.Distance == DistanceUnits.Miles ? nm * 6076.12M : DefinedUnits.Distance == DistanceUnits.Kilometers ? nm * 1852 : nm;
            range.Value = Math.Max(range.Minimum, Math.Min(range.Maximum, v));
        }

        private void vorSetDefaultRange_Click(object sender, EventArgs e) => SetDefaultRange(vorRange);
        private void tacanSetDefaultRange_Click(object sender, EventArgs e) => SetDefaultRange(tacanRange);

        private string ChooseFile(string title, string filter) {
            // The dialog starts in the last folder used if that folder still exists, a folder
            // shared by the image and thumbnail pickers. It returns null on cancel; otherwise it
            // remembers the chosen file's folder and returns the file's path.
            using (var dialog = new OpenFileDialog { Title = title, Filter = filter, InitialDirectory = Directory.Exists(lastFolder) ? lastFolder : string.Empty }) {
                if (dialog.ShowDialog(this) != DialogResult.OK) return null;
                lastFolder = Path.GetDirectoryName(dialog.FileName);
                return dialog.FileName;
            }
        }

        private void OnImageGetFilenameClick(object sender, EventArgs e) {
            string file = ChooseFile("Background Image", "Images|*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.tif;*.tiff|All files|*.*");
            if (file == null) return;
            imageFilename.Text = file;
            // The file stays open only while the preview copy is resampled to the picture box size
            // and its size is read. Disposing the image then releases the file lock that
            // Image.FromFile holds.
            using (Image image = Image.FromFile(file)) {
                imagePicture.Image = U.ResampleImage(U.CreateNewImage(image), imagePicture.Size);
                // The ratio is width over height, so 1600 × 1200 gives 1.3333…, which the label
                // shows as 1.33333.
                imageAspectRatio = (double)image.Width / image.Height;
            }
            imageAspectRatioLabel.Text = imageAspectRatio.ToString("###0.0####");
        }

        /// <summary>With the aspect ratio kept, a width the user enters sets the height and a height the width.</summary>
        private void KeepAspect(NumericUpDown changed, NumericUpDown other, double factor) {
            // The handler acts only for the box that has focus, and not while loading or while
            // KeepAspect itself is writing. A zero, negative, NaN or infinite factor, such as 1
            // divided by a ratio of 0, leaves the other box alone.
            if (resizingImage || loading || !changed.ContainsFocus || !imagePreserveAspectRatio.Checked || double.IsNaN(factor) || double.IsInfinity(factor) || factor <= 0) return;
            resizingImage = true;
            // With a ratio of 1.5, a width of 300 sets the height to 300 × (1 / 1.5) = 200. The
            // result is clamped to the other box's Minimum and Maximum.
            other.Value = Math.Max(other.Minimum, Math.Min(other.Maximum, (decimal)((double)changed.Value * factor)));
            resizingImage = false;
        }

        /// <summary>
        /// Width changes use the inverse of the ratio, and height changes use the ratio itself.
        /// </summary>
        private void imageWidth_ValueChanged(object sender, EventArgs e) => KeepAspect(imageWidth, imageHeight, 1 / imageAspectRatio);
        private void imageHeight_ValueChanged(object sender, EventArgs e) => KeepAspect(imageHeight, imageWidth, imageAspectRatio);

        private void ImagePreserveAspectRatioCheckedChanged(object sender, EventArgs e) {
            // Turning preservation on takes the current width over height as the ratio, so 400 and
            // 100 give 4. With a height of zero, the previous ratio is kept.
            if (imagePreserveAspectRatio.Checked && imageHeight.Value > 0) imageAspectRatio = (double)imageWidth.Value / (double)imageHeight.Value;
            imageAspectRatioLabel.Text = imageAspectRatio.ToString("###0.0####");
        }

        private Guid LibraryObjectGuid() {
            Guid guid;
            // Text that does not parse as a GUID gives Guid.Empty, which the callers here treat as
            // no library object.
            return Guid.TryParse(libraryObjectGuid.Text, out guid) ? guid : Guid.Empty;
        }

        private void libraryObjectScale_ValueChanged(object sender, EventArgs e) {
            // Only a library object with a valid GUID shows a size, worked out from its record and
            // the current scale.
            if (shapeType != ShapeType.LibraryObject || LibraryObjectGuid() == Guid.Empty) return;
            libraryObjectSize.Text = U.LibraryObjectDimensions(U.GetLibraryObjectRecord(LibraryObjectGuid()), (double)libraryObjectScale.Value);
        }

        /// <summary>Another library object takes this one's place and position; the GUID is saved with the object.</summary>
        private void OnChangeGuidButtonClick(object sender, EventArgs e) {
            Guid guid;
            string text = Microsoft.VisualBasic.Interaction.InputBox("GUID of the library object to place here", "Replace Library Object", libraryObjectGuid.Text);
            // A cancelled or unparsable entry changes nothing. A valid GUID is written in D form:
            // hyphen-grouped hex digits without braces.
            if (!Guid.TryParse(text, out guid)) return;
            libraryObjectGuid.Text = guid.ToString("D");
            libraryObjectName.Text = U.GetLibraryObjectRecord(guid).Name;
            // The size text is refreshed for the new object at the current scale. The preview then
            // shows a new image made from the library bitmap, which is disposed afterwards.
            libraryObjectScale_ValueChanged(sender, e);
            using (Bitmap bitmap = U.GetLibraryObjectImage(guid)) libraryObjectImage.Image = U.CreateNewImage(bitmap);
        }

        /// <summary>Copies a picture the user chooses to the thumbnail file the dialog shows for this object.</summary>
        private void CopyThumbnail(string target, PictureBox picture) {
            string file = ChooseFile("Thumbnail", "Images|*.jpg;*.jpeg;*.png;*.bmp|All files|*.*");
            if (file == null) return;
            // The target folder is created if it is missing, and an existing thumbnail is
            // overwritten. The copy is then read back for the preview.
            Directory.CreateDirectory(Path.GetDirectoryName(target));
            File.Copy(file, target, true);
            // The Bitmap opened on the target file is disposed once CreateNewImage has built the
            // preview image. This releases the file lock.
            using (var image = new Bitmap(target)) picture.Image = U.CreateNewImage(image);
        }

        private void libraryObjectGetImage_Click(object sender, EventArgs e) {
            // Library thumbnails need a valid GUID. The target path comes from
            // U.GetLibraryObjectImagePath for that GUID.
            if (LibraryObjectGuid() != Guid.Empty) CopyThumbnail(U.GetLibraryObjectImagePath(LibraryObjectGuid()), libraryObjectImage);
        }

        private void genericBuildingGetImage_Click(object sender, EventArgs e) =>
            CopyThumbnail(string.Format(@"{0}\GenericBuildings\{{{1}}}.jpg", FSEnvironment.VersionFolder, ((SceneryObject)sceneryObject).ObjectID()), genericBuildingImage);

        private void OnProjectFolderMouseHover(object sender, EventArgs e) => toolTip1.SetToolTip(projectFolder, projectFolder.Text);
        private void OnProjectNameMouseHover(object sender, EventArgs e) => toolTip1.SetToolTip(projectName, projectName.Text);

        private void OnSetSlopedButton_Click(object sender, EventArgs e) {
            // Only a Yes answer marks the airport sloped. The flag is global, and this handler
            // disables its button afterwards, offering no way to undo it.
            if (MessageBox.Show(this, "Make this airport sloped? Altitudes of its objects become editable.", "Sloped Airport", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes) return;
            FSEnvironment.AirportIsSloped = true;
            setSlopedButton.Enabled = false;
        }

        private void setVertexAlt2FsAltClick(object sender, EventArgs e) {
            // The altitude box takes the aircraft's current altitude, with three decimals, only
            // while a simulator is connected.
            if (SYRITIAEnvironment.Connected) altitude.Text = G.AircraftInfo.Altitude.ToString("####0.000");
        }

        /// <summary>Edits the sloped sign values that LoadTaxisign put in G.SlopedSignProperties and the save writes back.</summary>
        private void OnSlopedProperties_Click(object sender, EventArgs e) {
            // The property grid edits the shared G.SlopedSignProperties object directly, so
            // changes stay however the small form is closed. Both the form and the grid are
            // disposed when it closes.
            using (var form = new Form { Text = "Sloped Sign Properties", Size = new Size(360, 300), StartPosition = FormStartPosition.CenterParent })
            using (var grid = new PropertyGrid { Dock = DockStyle.Fill, SelectedObject = G.SlopedSignProperties }) {
                form.Controls.Add(grid);
                form.ShowDialog(this);
            }
        }

        private void ShapePolyTypeSelectedIndexChanged1(object sender, EventArgs e) {
            // The tag list is refreshed for the new poly type, and its first tag is selected when
            // the list has any.
            getValidShapePolyTags();
            if (shapePolyTag.Items.Count > 0) shapePolyTag.SelectedIndex = 0;
        }

        /// <summary>
        /// Vector types work the same way: valid tags are reloaded and the first one is selected if
        /// any exist.
        /// </summary>
        private void shapeVectorType_SelectedIndexChanged(object sender, EventArgs e) {
            getValidShapeVectorTags();
            if (shapeVectorTag.Items.Count > 0) shapeVectorTag.SelectedIndex = 0;
        }

        /// <summary>Puts a sign code at the caret of the label; the label's own parse then redraws the preview.</summary>
        private void InsertSign(string code) {
            // Any selected text is replaced by the code. The caret is placed after it and focus
            // returns to the label, so typing goes on after the insert.
            int at = taxisignLabel.SelectionStart;
            taxisignLabel.Text = taxisignLabel.Text.Remove(at, taxisignLabel.SelectionLength).Insert(at, code);
            taxisignLabel.SelectionStart = at + code.Length;
            taxisignLabel.Focus();
        }

        /// <summary>
        /// The letters l, d, i, m, r and u are sign-type codes, and the other buttons insert symbol
        /// characters. Every inserted code is also a character the KeyPress filter lets through.
        /// </summary>
        private void taxisignLocationType_Click(object sender, EventArgs e) => InsertSign("l");
        private void taxisignDirectionType_Click(object sender, EventArgs e) => InsertSign("d");
        private void taxisignInformationType_Click(object sender, EventArgs e) => InsertSign("i");
        private void taxisignMandatoryType_Click(object sender, EventArgs e) => InsertSign("m");
        private void distanceRemainingType_Click(object sender, EventArgs e) => InsertSign("r");
        private void OnTaxisignBothSides_Click(object sender, EventArgs e) => InsertSign("u");
        private void taxisignUpArrow_Click(object sender, EventArgs e) => InsertSign("^");
        private void taxisignUpRightArrow_Click(object sender, EventArgs e) => InsertSign("'");
        private void taxisignRightArrow_Click(object sender, EventArgs e) => InsertSign(">");
        private void taxisignDownRightArrow_Click(object sender, EventArgs e) => InsertSign("/");
        private void taxisignDownArrow_Click(object sender, EventArgs e) => InsertSign("v");
        private void taxisigndownLeftArrow_Click(object sender, EventArgs e) => InsertSign("\\");
        private void taxisignLeftArrow_Click(object sender, EventArgs e) => InsertSign("<");
        private void taxisignUpLeftArrow_Click(object sender, EventArgs e) => InsertSign("`");
        private void taxisignDash_Click(object sender, EventArgs e) => InsertSign("-");
        private void taxisignDot_Click(object sender, EventArgs e) => InsertSign(".");
        private void taxisignVerticalLine_Click(object sender, EventArgs e) => InsertSign("|");
        private void taxisignRunwayBoundary_Click(object sender, EventArgs e) => InsertSign("=");
        private void taxisignIlsBoundary_Click(object sender, EventArgs e) => InsertSign("#");
        private void taxisignDoNotEnter_Click(object sender, EventArgs e) => InsertSign("x");
        private void taxisignLeftBorder_Click(object sender, EventArgs e) => InsertSign("[");
        private void taxisignRightBorder_Click(object sender, EventArgs e) => InsertSign("]");

        /// <summary>Only the characters ParseTaxisign knows can be typed.</summary>
        private void taxisignLabel_KeyPress(object sender, KeyPressEventArgs e) {
            // Control keys such as Backspace, letters and digits always pass. Any other character
            // is dropped unless it appears in the listed symbols.
            e.Handled = !char.IsControl(e.KeyChar) && !char.IsLetterOrDigit(e.KeyChar) && "_ ->^'<v`/\\[]x#=.|".IndexOf(e.KeyChar) < 0;
        }

        /// <summary>The preview follows the label; save stays off while the label is empty or does not parse.</summary>
        private void taxisignLabel_TextChanged(object sender, EventArgs e) {
            // The label is parsed into a preview image and a status. The image is assigned
            // whatever the status is.
            TaxiSignArgs args = U.ParseTaxisign(taxisignLabel.Text, 0.65);
            taxiSignImage.Image = args.Symbols;
            switch (args.ParseStatus) {
                case TaxiSignParseStatus.Ok: taxisignParseError.Text = string.Empty; break;
                case TaxiSignParseStatus.Empty: taxisignParseError.Text = "The label is empty"; break;
                case TaxiSignParseStatus.InitialCodeError: taxisignParseError.Text = "The label must start with a sign type: l, m, i, d, r or u"; break;
                // Every status other than Ok, Empty and InitialCodeError shows this message.
                default: taxisignParseError.Text = "The label holds characters a sign cannot show"; break;
            }
            saveButton.Enabled = args.ParseStatus == TaxiSignParseStatus.Ok;
        }

        /// <summary>
        /// The error label is visible only while it has text. The empty message set on a good parse
        /// therefore hides it.
        /// </summary>
        private void taxisignParseError_TextChanged(object sender, EventArgs e) => taxisignParseError.Visible = taxisignParseError.Text.Length > 0;

        /// <summary>
        /// Editing a field clears that field's error mark, so an earlier validation message does
        /// not stay shown.
        /// </summary>
        private void onAltitudeTextChanged(object sender, EventArgs e) => errorProvider1.SetError(altitude, string.Empty);
        private void aptName_TextChanged(object sender, EventArgs e) => errorProvider1.SetError(aptName, string.Empty);
        private void aptCity_TextChanged(object sender, EventArgs e) => errorProvider1.SetError(aptCity, string.Empty);
        private void aptState_TextChanged(object sender, EventArgs e) => errorProvider1.SetError(aptState, string.Empty);
        private void aptCountry_TextChanged(object sender, EventArgs e) => errorProvider1.SetError(aptCountry, string.Empty);
        /// <summary>
        /// This handler is shared by the VASI bias boxes, so it clears the mark on whichever
        /// control raised the event.
        /// </summary>
        private void onRunwayVasiBiasValueChanged(object sender, EventArgs e) => errorProvider1.SetError((Control)sender, string.Empty);
        private void runwayWidth_ValueChanged(object sender, EventArgs e) => errorProvider1.SetError(runwayWidth, string.Empty);
        /// <summary>
        /// Surface transparency can be set only once a surface is chosen; likewise, a beacon base
        /// needs a beacon type.
        /// </summary>
        private void runwaySurface_SelectedIndexChanged(object sender, EventArgs e) => runwaySurfaceTransparent.Enabled = runwaySurface.SelectedIndex >= 0;
        private void beaconType_SelectedIndexChanged(object sender, EventArgs e) => beaconBaseType.Enabled = beaconType.SelectedIndex >= 0;
        private void vorType_SelectedIndexChanged(object sender, EventArgs e) => errorProvider1.SetError(vorType, string.Empty);
        private void ShapePolyTagSelectedIndexChanged(object sender, EventArgs e) => errorProvider1.SetError(shapePolyTag, string.Empty);
        /// <summary>
        /// Switching tabs clears every error mark in the dialog at once.
        /// </summary>
        private void tabControl_SelectionChanged(object sender, EventArgs e) => errorProvider1.Clear();
    }
}
