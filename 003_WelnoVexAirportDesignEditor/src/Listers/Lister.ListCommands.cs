/*
 * Runs the lister form's commands: toolbar buttons, keyboard shortcuts and list-type switching for
 * an ObjectListView whose rows wrap scenery objects in FSPropertiesView. Most handlers read the
 * selection or row order of objectList1 and change the underlying scenery objects or the current
 * airport's item collection. They redraw the shape held in each object's Tag and then raise
 * ListIsDirty so listeners learn the data changed. Switching list type calls ProcessReorder before
 * InitializeList resets the controls from saved settings and calls DisplayList. The reOrdered flag
 * is set by drag-drop and random parking order, and cleared on reinitialization or when the
 * original parking order is restored.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using AMS.Profile;
using BrightIdeasSoftware;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.ObjectProperties;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Interface;
using WelnoVex.Flightsim.Scenery;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor.Listers
{
    public partial class Lister : Form
    {
        /// <summary>
        /// Acts only when the first selected row is an image that has a shape in its Tag and is not
        /// in the custom hidden list; any other case returns without changing anything.
        /// </summary>
        private void OnImageVisibleCheckedChanged(object sender, EventArgs e)
        {
            if (objectList1.SelectedObjects.Count == 0)
            {
                return;
            }

            var lv = (FSPropertiesView) objectList1.SelectedObjects[0];

            if (lv == null)
            {
                return;
            }

            var g = lv.SceneryObject;

            if (g.Type != SceneryObjectType.Image)
            {
                return;
            }

            if (g.Tag == null)
            {
                return;
            }

            // Objects hidden with F8 stay in the custom hidden list, and returning here keeps this
            // checkbox from redrawing them as normal.
            if (FSEnvironment.SceneryFile.HiddenList.Contains(g))
            {
                    return;
            }

            var shape = (SYRITIAShapeBase) g.Tag;

            // The Visible flag and the drawn shape are updated together so the model and the
            // display agree; the first row is then refreshed and focus goes back to the list.
            g.Visible = imageVisible.Checked;
            shape.Draw(imageVisible.Checked ? DrawType.Normal : DrawType.Hidden);
            Text = "Images";
            UpdateListObject(0);
            ActiveControl = objectList1;
        }

        /// <summary>
        /// Rebuilds parkingList from the rows in their current display order, so a dragged or
        /// randomized order becomes the sequence passed to U.ReIndexParking, whose return value
        /// replaces the field.
        /// </summary>
        private void ReOrderParking()
        {
            parkingList.Items.Clear();

            foreach (var o in objectList1.Objects)
            {
                var lv = (FSPropertiesView) o;
                parkingList.Items.Add(lv.SceneryObject);
            }

            parkingList = U.ReIndexParking(parkingList);
            ListIsDirty?.Invoke();
        }

        /// <summary>
        /// Removes every runway from the current airport's items, then appends each listed row's
        /// object in display order, so the runways end up after all other item types.
        /// </summary>
        private void ReOrderRunways()
        {
            var max = FSEnvironment.CurrentAirport.Items.Count;

            // Runs backwards so RemoveAt never shifts an unchecked item: with [R, R, T] a forward
            // loop removing index 0 would move the second R to index 0 and then skip it.
            for (var i = max - 1; i >= 0; i--)
            {
                if (FSEnvironment.CurrentAirport.Items[i].Type == SceneryObjectType.Runway)
                {
                    FSEnvironment.CurrentAirport.Items.RemoveAt(i);
                }
            }

            foreach (var o in objectList1.Objects)
            {
                var lv = (FSPropertiesView) o;
                FSEnvironment.CurrentAirport.Items.Add(lv.SceneryObject);
            }

            ListIsDirty?.Invoke();
        }

        /// <summary>
        /// Same remove-then-append pass as ReOrderRunways, applied to approach items.
        /// </summary>
        private void ReOrderApproaches()
        {
            var max = FSEnvironment.CurrentAirport.Items.Count;

            for (var i = max - 1; i >= 0; i--)
            {
                if (FSEnvironment.CurrentAirport.Items[i].Type == SceneryObjectType.Approach)
                {
                    FSEnvironment.CurrentAirport.Items.RemoveAt(i);
                }
            }

            foreach (var o in objectList1.Objects)
            {
                var lv = (FSPropertiesView) o;
                FSEnvironment.CurrentAirport.Items.Add(lv.SceneryObject);
            }

            ListIsDirty?.Invoke();
        }

        /// <summary>
        /// One button serves two lists: for taxi points it starts a re-index, for parking it
        /// restores the original order, and every other list type ignores the click.
        /// </summary>
        private void OnSetOriginalParkingOrderClick(object sender, EventArgs e)
        {
            switch (selectedListType)
            {
                case ListType.TaxiPoints:

                    ReIndexTaxiPoints();
                    return;

                case ListType.Parking:

                    break;

                default:
                    return;
            }

            // The view is reset and reloaded through ProcessParkingList, and reOrdered is cleared
            // so the discarded order is no longer flagged as pending.
            SetupObjectList();
            ProcessParkingList();
            reOrdered = false;
        }

        /// <summary>
        /// Shows a confirmation that includes TaxiPointIndexer.HighestIndexUsed(); only OK changes
        /// anything, and Cancel leaves the network and undo history untouched.
        /// </summary>
        private void ReIndexTaxiPoints()
        {
            var msg = string.Format("This will re-index the taxi network including taxi points.   You should only do this yourself if you have a taxi point with an index greater than 3999.  The current highest index used is {0}.\n\nIf you decide to proceed SYRITIA will clear the undo/redo stack.  This is to ensure that there is no risk of restoring previously deleted points or removing points that have been re-indexed. \n\nIf you wish to re-index now Click OK.  To leave things as they are Click Cancel\n", TaxiPointIndexer.HighestIndexUsed().ToString());

            switch (MessageBox.Show(msg, "Re-Index Taxipoints", MessageBoxButtons.OKCancel,
                MessageBoxIcon.Warning))
            {
                case DialogResult.OK:

                    Cursor = Cursors.WaitCursor;
                    // The undo/redo history is cleared before re-indexing because stored steps
                    // would refer to the old indices.
                    G.UndoRedoManager.Clear();
                    TaxiPointIndexer.ReIndex();

                    G.ProjectIsDirty = true;
                    DisplayList(selectedListType);

                    Cursor = Cursors.Default;

                    break;

                case DialogResult.Cancel:

                    break;
            }
        }

        /// <summary>
        /// Sorts parking rows into groups by their parking type text in upper case, then rebuilds
        /// the list from those groups.
        /// </summary>
        private void OnSetRandomParkingClick(object sender, EventArgs e)
        {
            var fuelList = new List<FSPropertiesView>();
            var gateList = new List<FSPropertiesView>();
            var rampList = new List<FSPropertiesView>();
            var cargoList = new List<FSPropertiesView>();
            var otherList = new List<FSPropertiesView>();

            foreach (var o in objectList1.Objects)
            {
                var lv = (FSPropertiesView) o;
                // Every row is cast to TaxiwayParking, so this handler expects the parking list to
                // be on display.
                var tw = (TaxiwayParking) lv.SceneryObject;

                // CARGO is tested first and anywhere in the text, so a type that contains CARGO
                // goes to the cargo group even if it starts with GATE or RAMP; the remaining
                // prefixes are tested in the order GATE, RAMP, FUEL.
                if (tw.ParkingType.ToString().ToUpper().Contains("CARGO"))
                {
                    cargoList.Add(lv);
                }
                else
                {
                    if (tw.ParkingType.ToString().ToUpper().StartsWith("GATE"))
                    {
                        gateList.Add(lv);
                    }
                    else
                    {
                        if (tw.ParkingType.ToString().ToUpper().StartsWith("RAMP"))
                        {
                            rampList.Add(lv);
                        }
                        else
                        {
                            if (tw.ParkingType.ToString().ToUpper().StartsWith("FUEL"))
                            {
                                fuelList.Add(lv);
                            }
                            else
                            {
                                otherList.Add(lv);
                            }
                        }
                    }
                }
            }

            // Only the cargo, gate and ramp groups are passed to U.RandomizeList; the fuel and
            // other groups keep their current relative order.
            U.RandomizeList(cargoList);
            U.RandomizeList(gateList);
            U.RandomizeList(rampList);

            var all = new List<FSPropertiesView>();

            // Groups are joined in the fixed order cargo, gate, ramp, fuel, other, so each group
            // stays together after randomizing.
            all.AddRange(cargoList);
            all.AddRange(gateList);
            all.AddRange(rampList);
            all.AddRange(fuelList);
            all.AddRange(otherList);

            // Only the displayed rows are replaced here; reOrdered records that the display order
            // now differs from the stored one.
            objectList1.SetObjects(all);

            reOrdered = true;
        }

        private void OnCenterOnObectCheckedChanged(object sender, EventArgs e)
        {
            // Stored per list type under the LISTER section; InitializeList reads the same key
            // back, defaulting to true.
            G.Settings.SetValue("LISTER", selectedListType.ToString(), centerOnObject.Checked.ToString());
        }

        /// <summary>
        /// Gives the zoom text used when no saved value exists: 25 for images, navaids and nearby
        /// airports, 75 for exclusions and terrain polygons, 5 for waypoints, and CommentWidth for
        /// all other types.
        /// </summary>
        private int DefaultZoomFactor(ListType listType)
        {
            switch (listType)
            {
                case ListType.Images:
                case ListType.Navaids:
                case ListType.NearbyAirports:

                    return 25;

                case ListType.Exclusions:
                case ListType.TerrainPolygons:

                    return 75;

                case ListType.Waypoints:

                    return 5;

                default:

                    return CommentWidth;
            }
        }

        private void OnSelectAllButtonClick(object sender, EventArgs e)
        {
            SelectAllInList();
        }

        private void SelectAllInList()
        {
            // All rows are selected inside one BeginUpdate/EndUpdate batch so the control repaints
            // once; Select then returns focus to the list, which ProcessCmdKey requires before it
            // handles shortcut keys.
            objectList1.BeginUpdate();

            for (var i = 0; i < objectList1.Items.Count; i++)
            {
                var item = (OLVListItem) objectList1.Items[i];
                item.Selected = true;
            }

            objectList1.EndUpdate();

            objectList1.Select();
        }

        private void OnDragDropOkClick(object sender, EventArgs e)
        {
        }

        private void OnClearAllButtonClick(object sender, EventArgs e)
        {
            // Mirrors SelectAllInList, deselecting every row in one batch and refocusing the list.
            objectList1.BeginUpdate();

            for (var i = 0; i < objectList1.Items.Count; i++)
            {
                var item = (OLVListItem) objectList1.Items[i];
                item.Selected = false;
            }

            objectList1.EndUpdate();

            objectList1.Select();
        }

        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            // Shortcuts are handled only while the list is the active control; otherwise false
            // lets the key continue on its normal path.
            if (ActiveControl != objectList1)
            {
                return false;
            }

            // ProcessKeyPress returns true for every key, so while the list is active every key
            // reaching here is reported as handled, including keys with no case below.
            var result = ProcessKeyPress(keyData);
            return result;
        }

        private bool ProcessKeyPress(Keys keyData)
        {
            switch (keyData)
            {
                case Keys.Delete:

                    DeleteItemsFromList();

                    break;

                // Needs G.ProKeyActive and exactly one selected row; GenerateXmlForInfo is true
                // only while the RawDataView dialog is open, and row 0 is refreshed afterwards.
                case Keys.Control | Keys.Enter:

                    if (!G.ProKeyActive)
                    {
                        break;
                    }
                    if (objectList1.SelectedObjects.Count != 1)
                    {
                        break;
                    }

                    FSEnvironment.GenerateXmlForInfo = true;

                    var lv = (FSPropertiesView) objectList1.SelectedObjects[0];
                    var sbase = lv.SceneryObject;

                    using (RawDataView rdv = new RawDataView(sbase, false))
                    {
                        DialogHelper.ShowDialog(this, rdv);
                        UpdateListObject(0);
                    }

                    FSEnvironment.GenerateXmlForInfo = false;
                    Focus();

                    break;

                case Keys.Control | Keys.A:

                    SelectAllInList();

                    break;

                // Moves a single selection up from the first selected index; a multi-selection
                // collapses, so {3, 5} becomes just 2, and at index 0 nothing changes.
                case Keys.Up:

                    if (objectList1.SelectedIndices.Count == 0 || objectList1.Items.Count == 0)
                    {
                        break;
                    }

                    var previousIndex = objectList1.SelectedIndices[0];

                    if (previousIndex > 0)
                    {
                        objectList1.SelectedIndices.Clear();
                        previousIndex--;
                        objectList1.Items[previousIndex].Selected = true;
                    }

                    break;

                // Moves a single selection down from the first selected index; with 10 rows, index
                // 9 stays selected because 9 is not below Count - 1.
                case Keys.Down:

                    if (objectList1.SelectedIndices.Count == 0 || objectList1.Items.Count == 0)
                    {
                        break;
                    }

                    var nextIndex = objectList1.SelectedIndices[0];

                    if (nextIndex < objectList1.Items.Count - 1)
                    {
                        objectList1.SelectedIndices.Clear();
                        nextIndex++;
                        objectList1.Items[nextIndex].Selected = true;
                    }

                    break;

                // Home and End clear the selection and select the first or last row, doing nothing
                // on an empty list.
                case Keys.Home:

                    if (objectList1.Items.Count == 0)
                    {
                        break;
                    }

                    objectList1.SelectedIndices.Clear();
                    objectList1.Items[0].Selected = true;

                    break;

                case Keys.End:

                    if (objectList1.Items.Count == 0)
                    {
                        break;
                    }

                    objectList1.SelectedIndices.Clear();
                    objectList1.Items[objectList1.Items.Count - 1].Selected = true;

                    break;

                // F8 custom-hides the selected objects and Shift+F8 shows them again.
                case Keys.F8:

                    CustomHideSelectedObjects();

                    break;

                case Keys.F8 | Keys.Shift:

                    ShowCustomHideObjects();

                    break;
            }

            return true;
        }

        /// <summary>
        /// Shows any hidden objects
        /// </summary>
        public void ShowCustomHideObjects()
        {
            // Only selected rows are processed, and only when G.ProKeyActive and the list type
            // allows custom hide. Each row passing U.CanEdit is removed from the hidden list and
            // redrawn normally, and then the list is reloaded.
            if (!G.ProKeyActive)
            {
                return;
            }

            if (CannotCustomHideInSelectedList())
            {
                return;
            }

            // The current selection is cleared before any shapes are redrawn.
            G.Selection.ClearAll();

            foreach (var o in objectList1.SelectedObjects)
            {
                var so = GetSceneryObjectFromList(o);

                if (U.CanEdit(so))
                {
                    var shape = (SYRITIAShapeBase) so.Tag;
                    FSEnvironment.SceneryFile.HiddenList.Delete(so);
                    shape.Draw(DrawType.Normal);
                }
            }

            ListIsDirty?.Invoke();
            LoadList(selectedListType);
        }

        /// <summary>
        /// Counterpart of ShowCustomHideObjects: each editable selected object is added to the
        /// hidden list and drawn hidden, and then the list is reloaded.
        /// </summary>
        private void CustomHideSelectedObjects()
        {
            if (!G.ProKeyActive)
            {
                return;
            }

            if (CannotCustomHideInSelectedList())
            {
                return;
            }

            G.Selection.ClearAll();

            // The hidden list is created on first use so Add has a target.
            if (FSEnvironment.SceneryFile.HiddenList == null)
            {
                FSEnvironment.SceneryFile.HiddenList = new CustomHideList();
            }

            foreach (var o in objectList1.SelectedObjects)
            {
                var so = GetSceneryObjectFromList(o);

                if (U.CanEdit(so))
                {
                    FSEnvironment.SceneryFile.HiddenList.Add(so);
                    var shape = (SYRITIAShapeBase) so.Tag;
                    shape.Draw(DrawType.Hidden);
                }
            }

            ListIsDirty?.Invoke();
            LoadList(selectedListType);
        }

        /// <summary>
        /// Both custom hide commands return early when this is true; every list type not named here
        /// allows custom hide.
        /// </summary>
        private bool CannotCustomHideInSelectedList()
        {
            if (selectedListType == ListType.Comms ||
                selectedListType == ListType.Models ||
                selectedListType == ListType.TaxiDesignators ||
                selectedListType == ListType.NearbyAirports ||
                selectedListType == ListType.Approaches)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// One button serves two lists: for GP objects it opens the layer editor, and for every
        /// other list it resets the draw flags.
        /// </summary>
        private void OnSetDefaultDrawFlagsClick(object sender, EventArgs e)
        {
            if (selectedListType == ListType.GpObjects)
            {
                DoGpObjectsChangeLayer();
            }
            else
            {
                DoPathDefaultFlags();
            }
        }

        private void DoGpObjectsChangeLayer()
        {
            // Starts the dialog at layer 24 unless exactly one row is selected, in which case that
            // object's GpLayer is used.
            var currentLayer = 24;

            if (objectList1.SelectedItems.Count == 1)
            {
                var lv = (FSPropertiesView) objectList1.SelectedObjects[0];
                var sbase = (ICustomGroundObject) lv.SceneryObject;
                currentLayer = sbase.GpLayer;
            }

            var frm = new EditGPLayers(currentLayer);
            // The handler is attached only while the modal dialog is open, so repeated use never
            // adds subscriptions.
            frm.LayerUpdated += OnEditLayerLayerUpdated;
            frm.ShowDialog();
            frm.LayerUpdated -= OnEditLayerLayerUpdated;

            ActiveControl = objectList1;
        }

        /// <summary>
        /// A value of -1 is ignored; any other layer is assigned to every selected object, each
        /// view is regenerated, and the list is rebuilt.
        /// </summary>
        private void OnEditLayerLayerUpdated(int newLayer)
        {
            if (newLayer == -1)
            {
                return;
            }

            foreach (var o in objectList1.SelectedObjects)
            {
                var sbase = GetSceneryObjectFromList(o);
                // Each selected object is cast to ICustomGroundObject, so this handler expects the
                // GP objects list.
                var cgo = (ICustomGroundObject) sbase;
                cgo.GpLayer = newLayer;
                cgo.GenerateView("Lister");
            }

            ListIsDirty?.Invoke();

            objectList1.BuildList();
        }

        /// <summary>
        /// Builds the warning text, adding an overwrite notice when the target version is P33, P34,
        /// P35 or P36. On Yes it calls the apron or taxi default-flag routine depending on the list
        /// type, then marks the project dirty.
        /// </summary>
        private void DoPathDefaultFlags()
        {
            var msg = "You are about to set the DrawSurface and DrawDetail flags to the default stock values.  This is useful if you have a project or file created by a version of SYRITIA prior to 1.60 that you want to work correctly in Prepar3D v2.  Versions of FS prior to Prepar3D v2 ignore these flags so their setting is not important.  However P3D v2 version will recognize and act on the DrawSurface flag.  ";

            if (FSEnvironment.TargetVersion == FSVersion.P33 ||
                FSEnvironment.TargetVersion == FSVersion.P34 ||
                FSEnvironment.TargetVersion == FSVersion.P35 ||
                FSEnvironment.TargetVersion == FSVersion.P36)
            {
                msg += "This action will over write any changes you may have made to the flags in this project.  ";
            }

            switch (
                MessageBox.Show(
                    msg + "\n\nClick Yes to proceed and No to abort.\n",
                    "Set Draw Flags to Default Values", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk))
            {
                case DialogResult.Yes:

                    if (selectedListType == ListType.Aprons)
                    {
                        U.SetDefaultApronDrawFlags();
                    }
                    else
                    {
                        U.SetDefaultTaxiDrawFlags(true);
                    }

                    G.ProjectIsDirty = true;
                    objectList1.BuildList();

                    break;

                case DialogResult.No:

                    break;
            }

            // The list is rebuilt after either answer.
            objectList1.BuildList();
        }

        /// <summary>
        /// Handles a change in the Combo Box that picks the list
        /// </summary>
        private void OnListTypeSelectorSelectedIndexChanged(object sender, EventArgs e)
        {
            // Runs before selectedListType changes, so it still sees the list being left and its
            // reOrdered state.
            ProcessReorder();

            // The selector text is mapped to a ListType; the global current type and the event are
            // then updated before the fields shift.
            var lt = listTypeSelector.Text.GetListType();

            G.CurrentListType = lt;

            // With currentListType A and selectedListType B, choosing C raises the event with (A,
            // C) and leaves currentListType B and selectedListType C.
            ListTypeChanged?.Invoke(currentListType, lt);

            currentListType = selectedListType;
            selectedListType = lt;

            InitializeList();
        }

        private void OnListerFormClosing(object sender, FormClosingEventArgs e)
        {
            // Every event's subscribers are cleared on closing, so none are called after the form
            // closes and the form no longer holds references to them.
            ListSelectionChanged = null;
            ImageVisibilityChanged = null;
            ImageZOrderChanged = null;
            TaxiDesignatorChanged = null;
            TaxinameChanged = null;
            ComChanged = null;
            ListIsDirty = null;
            DeleteObject = null;
            OpenApproach = null;
            ListTypeChanged = null;
        }

        /// <summary>
        /// Resets the per-list UI: the parking order buttons are hidden, reOrdered, listStatus and
        /// the filter text are cleared, and saved settings are applied before DisplayList is
        /// called.
        /// </summary>
        private void InitializeList()
        {
            taxiSignImage.SizeMode = PictureBoxSizeMode.CenterImage;
            sceneryObjectImage.SizeMode = PictureBoxSizeMode.Zoom;
            setOriginalParkingOrder.Visible = false;
            setRandomParkingOrder.Visible = false;

            reOrdered = false;
            listStatus = ListStatus.None;
            simpleFilter.Text = string.Empty;

            // Comms, taxi designators and approaches hide the center-on-object and zoom controls;
            // every other type shows them.
            if (selectedListType == ListType.Comms ||
                selectedListType == ListType.TaxiDesignators ||
                selectedListType == ListType.Approaches)
            {
                centerOnObject.Visible = false;
                centerOnObject.Checked = false;
                zoomFactor.Visible = false;
                zoomLabel.Visible = false;
            }
            else
            {
                centerOnObject.Visible = true;
                zoomFactor.Visible = true;
                zoomLabel.Visible = true;
            }

            // Both checkboxes come from the LISTER settings keyed by list type, with true when no
            // value is stored.
            centerOnObject.Checked = G.Settings.GetValue("LISTER", selectedListType.ToString(), true);
            useZoom.Checked = G.Settings.GetValue("LISTER", selectedListType + "_useZoom", true);
            generateFPs.Visible = selectedListType == ListType.Models;
            // selectInDisplay starts disabled on each list change and is visible only when
            // G.ProKeyActive.
            selectInDisplay.Enabled = false;
            selectInDisplay.Visible = G.ProKeyActive;

            // The zoom key is "z" plus the list type, so waypoints read "zWaypoints" and fall back
            // to "5".
            zoomFactor.Text = G.Settings.GetValue("LISTER", string.Format("z{0}", selectedListType),
                DefaultZoomFactor(selectedListType).ToString(
                    System.Threading.Thread.CurrentThread.CurrentCulture));

            DisplayList(selectedListType);
        }

        private void SetupObjectList()
        {
            // Resets the view and enables filtering, full-row selection and column reordering; the
            // drag source and RearrangingDropSink let the user drag rows into a new order.
            try
            {
                objectList1.ShowGroups = false;
                objectList1.Reset();
                objectList1.ShowCommandMenuOnRightClick = true;
                objectList1.ShowFilterMenuOnRightClick = true;
                objectList1.UseFiltering = true;
                objectList1.HideSelection = false;
                objectList1.GridLines = true;
                objectList1.FullRowSelect = true;
                objectList1.UseAlternatingBackColors = true;
                objectList1.TintSortColumn = false;
                objectList1.HeaderWordWrap = true;
                objectList1.View = View.Details;
                objectList1.UseSubItemCheckBoxes = false;
                objectList1.AllowColumnReorder = true;
                objectList1.DragSource = new SimpleDragSource();
                objectList1.DropSink = new RearrangingDropSink(false);
            }
            catch (Exception err)
            {
                // Exceptions here are only written to the console, so a failed setup leaves the
                // form open.
                Console.WriteLine(err);
            }
        }

        private void AllowDragDrop(bool allow)
        {
        }

        private void SaveObjectListState()
        {
            // Layouts are saved per list type, so the parking list writes Parking.bin in
            // listFolder; LoadObjectListState and the reset button build the same path.
            stateFile = Path.Combine(listFolder, selectedListType + ".bin");

            if (!string.IsNullOrEmpty(stateFile))
            {
                File.WriteAllBytes(stateFile, objectList1.SaveState());
            }
        }

        private void LoadObjectListState()
        {
            stateFile = Path.Combine(listFolder, selectedListType + ".bin");

            // Restores a layout only when a saved file exists; otherwise the view keeps its
            // current layout.
            if (File.Exists(stateFile))
            {
                var bytes = File.ReadAllBytes(stateFile);
                objectList1.RestoreState(bytes);
            }
        }

        private void OnSaveSetupButtomClick(object sender, EventArgs e)
        {
            SaveObjectListState();
        }

        private void OnResetLayoutToDefaultButtonClick(object sender, EventArgs e)
        {
            // Deleting the saved layout and redisplaying brings back the default columns; when no
            // file exists the click does nothing.
            stateFile = Path.Combine(listFolder, selectedListType + ".bin");

            if (File.Exists(stateFile))
            {
                File.Delete(stateFile);
                objectList1.ShowGroups = false;

                DisplayList(selectedListType);
            }
        }

        private void OnObjectList1Dropped(object sender, OlvDropEventArgs e)
        {
            // A row dropped into a new position marks the order as changed.
            reOrdered = true;
        }

        private void OnSimpleFilterTextChanged(object sender, EventArgs e)
        {
            // The text box always uses match kind 0, a contains match.
            TimedFilter(objectList1, simpleFilter.Text);
        }

        private void TimedFilter(ObjectListView olv, string txt)
        {
            TimedFilter(olv, txt, 0);
        }

        /// <summary>
        /// matchKind 0 gives a contains filter, 1 a prefix filter and 2 a regex filter. Empty text
        /// or any other kind leaves the filter null, which removes the highlight renderer and the
        /// additional filter so all rows show.
        /// </summary>
        private void TimedFilter(ObjectListView olv, string txt, Int32 matchKind)
        {
            TextMatchFilter filter = null;
            if (!String.IsNullOrEmpty(txt))
            {
                switch (matchKind)
                {
                    case 0:
                        filter = TextMatchFilter.Contains(olv, txt);
                        break;
                    case 1:
                        filter = TextMatchFilter.Prefix(olv, txt);
                        break;
                    case 2:
                        filter = TextMatchFilter.Regex(olv, txt);
                        break;
                }
            }

            // Setup a default renderer to draw the filter matches
            if (filter == null)
                olv.DefaultRenderer = null;
            else
            {
                olv.DefaultRenderer = new HighlightTextRenderer(filter);
            }

            // Some lists have renderers already installed on columns, so we have to 
            // tell those renderers what filter to use for highlighting.
            HighlightTextRenderer highlightingRenderer = olv.GetColumn(0).Renderer as HighlightTextRenderer;
            // Only column 0 is checked, so renderers on other columns keep whatever filter they
            // had.
            if (highlightingRenderer != null) highlightingRenderer.Filter = filter;

            // Applied on top of any column filters chosen from the header menu; null removes only
            // this text filter.
            olv.AdditionalFilter = filter;
        }

        private void OnSelectInDisplayClick(object sender, EventArgs e)
        {
            // Runs only from the selectInDisplay button, which InitializeList disables and shows
            // only when G.ProKeyActive.
            GenerateSelection();
        }
    }
}
