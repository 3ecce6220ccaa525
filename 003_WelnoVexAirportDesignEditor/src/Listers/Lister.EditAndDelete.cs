/*
 * Handles editing and deleting of the rows selected in the lister's object list. A single-row edit
 * is routed by list type and object type to a dedicated dialog (approach, crosswind runway, model,
 * com, custom ground shape) or to the shared property dialog, whose changes are recorded as one
 * undo step. A multi-row edit opens a multi-edit dialog with only the editable objects. A delete
 * prompts when some rows are protected, then walks the selected rows from last to first and hands
 * each one to a handler for the current list type. The methods share objectList1.SelectedObjects,
 * G.Selection, G.Group and syritiaSelectedItems, and single edits rebuild G.Selection from the
 * rows before they edit.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using BrightIdeasSoftware;
using WelnoVex.AirportDesignEditor.Enumerations;
using static WelnoVex.AirportDesignEditor.ExtensionMethods;
using WelnoVex.AirportDesignEditor.Forms;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Interfaces;
using WelnoVex.AirportDesignEditor.ObjectProperties;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.AirportDesignEditor.UndoRedo;
using WelnoVex.Flightsim;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using TaxiwayPath = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayPath;

namespace WelnoVex.AirportDesignEditor.Listers {
    public partial class Lister : Form {
        /// <summary>
        /// Starts an edit of the first selected row. Comms, Approaches and Models lists go straight
        /// to EditSingleObject. Every other list first mirrors the rows into the global map
        /// selection and stops if that selection is empty.
        /// </summary>
        private void EditSingleSelect() {
            // The negated pair is true only for Comms and Approaches, so with the Models test the
            // whole condition matches exactly those three list types.
            if (!(selectedListType != ListType.Comms &&
                selectedListType != ListType.Approaches) || selectedListType == ListType.Models) {
                EditSingleObject();
            } else {
                // Must run before the GotSelected check below, since that check reads the
                // selection this call rebuilds.
                UpdateGlobalSelection();

                if (!G.Selection.GotSelected) {
                    return;
                }

                // In the Images list, editing does not open a dialog. It brings the image's map
                // shape to the front, provided the row is an image and has a shape attached.
                if (selectedListType == ListType.Images) {
                    var fSPropertiesView = (FSPropertiesView) objectList1.SelectedObjects[0];
                    var sceneryObject = fSPropertiesView.SceneryObject;

                    if (sceneryObject.Type != SceneryObjectType.Image) {
                        return;
                    }

                    if (sceneryObject.Tag == null) {
                        return;
                    }

                    var syriTiaShapeBase = (SYRITIAShapeBase) sceneryObject.Tag;

                    syriTiaShapeBase.MoveToFront();

                    // Gives keyboard focus back to the list after the map shape has been
                    // reordered.
                    ActiveControl = objectList1;
                } else {
                    EditSingleObject();
                }
            }
        }

        /// <summary>
        /// Edits several rows together. The user is warned once if any row fails U.CanEdit and may
        /// cancel. Otherwise only the rows that pass are given to the multi-edit dialog.
        /// </summary>
        private void EditMultiSelect() {
            var prompted = true;

            // Scans every row, with no early exit, so the warning is shown at most once whatever
            // the number of protected rows.
            foreach (var selected in objectList1.SelectedObjects) {
                if (!U.CanEdit(GetSceneryObjectFromList(selected))) {
                    prompted = false;
                }
            }

            if (!prompted) {
                var result =
                    MessageBox.Show(@"One or more selected items cannot be edited.  This may be because it is a stock item or because you have locked it yourself.  To edit those items that can be edited click OK.  To cancel the edit click Cancel.",
                                    @"Edit Objects", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk);

                if (result == DialogResult.Cancel) {
                    return;
                }
            }

            var editable = new List<SceneryBase>();

            foreach (var selected in objectList1.SelectedObjects) {
                var sceneryObject = GetSceneryObjectFromList(selected);

                if (U.CanEdit(sceneryObject)) {
                    editable.Add(sceneryObject);
                }
            }

            // The handler is attached only while the modal dialog is open and detached afterwards,
            // so a disposed dialog holds no reference back to this form.
            using (var dlg = new MultiEditPropertiesDialog(editable)) {
                dlg.PropertyChanged += OnPropertyDialogPropertyChanged;
                DialogHelper.ShowDialog(this, dlg);
                dlg.PropertyChanged -= OnPropertyDialogPropertyChanged;
            }
        }

        /// <summary>
        /// Called by the multi-edit dialog. When it reports a change, each selected row's view is
        /// regenerated and redrawn, parking changes are pushed down to their jetways, listeners are
        /// told the list is dirty, and the list is rebuilt. Every selected row is refreshed,
        /// including rows that were left out of the dialog.
        /// </summary>
        private void OnPropertyDialogPropertyChanged(bool propertyChanged) {
            if (!propertyChanged) {
                return;
            }

            foreach (var listItem in objectList1.SelectedObjects) {
                var sceneryObject = GetSceneryObjectFromList(listItem);

                sceneryObject.GenerateView("Lister");
                objectList1.RefreshObject(listItem);

                if (sceneryObject.Type == SceneryObjectType.TaxiwayParking) {
                    UpdateJetwayFromParking((AirportRecord.TaxiwayParking) sceneryObject);
                }
            }

            if (ListIsDirty != null) {
                ListIsDirty();
            }

            objectList1.BuildList();
        }

        /// <summary>
        /// Copies the parking's name and number into each of its child items of type Jetway, so the
        /// jetways keep matching the gate after it is renamed or renumbered. Other child types are
        /// skipped.
        /// </summary>
        private void UpdateJetwayFromParking(AirportRecord.TaxiwayParking parking) {
            var count = parking.Items.Count;

            for (var i = 0; i < count; ++i) {
                var selected = parking.Items[i];

                if (selected.Type != SceneryObjectType.Jetway) {
                    continue;
                }

                var jetway = (AirportRecord.Jetway) selected;
                jetway.GateName = parking.ParkingName;
                jetway.ParkingNumber = parking.Number;
            }
        }

        /// <summary>
        /// Replaces the global map selection with the shapes held in the Tag of the selected rows.
        /// For TaxiDesignators and Comms it returns at once, leaving the selection as it was.
        /// </summary>
        private void UpdateGlobalSelection() {
            if (selectedListType == ListType.TaxiDesignators || selectedListType == ListType.Comms) {
                return;
            }

            G.Selection.ClearAll();
            var num = objectList1.SelectedObjects.Count;

            for (var i = 0; i < num; i++) {
                var fSPropertiesView = (FSPropertiesView) objectList1.SelectedObjects[i];
                var sceneryObject = fSPropertiesView.SceneryObject;

                // The Tag is cast to the shape type, so the selection holds the map shapes, not
                // the list rows.
                G.Selection.Add((SYRITIAShapeBase) sceneryObject.Tag);
            }
        }

        /// <summary>
        /// Edits the first selected row. It stops quietly for stock-locked objects and for
        /// user-locked ones unless this lister's title is "Navaids". Then each object type is tried
        /// in a fixed order; each dedicated path returns early, and anything left over falls
        /// through to the shared property dialog.
        /// </summary>
        private void EditSingleObject() {
            listStatus = ListStatus.Edit;
            var fSPropertiesView = (FSPropertiesView) objectList1.SelectedObjects[0];
            var selected = fSPropertiesView.SceneryObject;

            if (selected.LockStatus == LockStatus.StockLocked) {
                return;
            }

            if (selected.LockStatus == LockStatus.Locked && Text != "Navaids") {
                return;
            }

            // An object with no shape in its Tag may continue only if it is a Com, Model, Runway
            // or Approach; ProcessNullTag returns true for any other type, which ends the edit.
            if (selected.Tag == null) {
                if (ProcessNullTag(selected)) {
                    return;
                }
            }

            if (selected.Type == SceneryObjectType.Effect && G.EffectsList.Count == 0) {
                MessageBox.Show("SYRITIA Cannot find any Effects.  Please check that your path to FS is correct.  If not then please change it.  If the path is correct then please check that the Effects sub folder contains effects.  The folder should contain a number of files with the extension fx.\n\nThe edit operation is cancelled.", @"Cannot Edit Effect", MessageBoxButtons.OK, MessageBoxIcon.None);
                return;
            }

            // When the first globally selected shape is a custom ground shape, its own editor
            // takes over and the type checks below are skipped.
            if (G.Selection.GotSelected) {
                if (EditCustomGroundObject()) {
                    return;
                }
            }

            // Approaches are not edited here: the OpenApproach event receives the approach and
            // this window closes.
            if (selected.Type == SceneryObjectType.Approach) {
                EditOrDeleteApproach(selected, true);
                return;
            }

            // Only crosswind runways have their own dialog. EditRunway returns false for the
            // others, which go on to the shared property dialog.
            if (selected.Type == SceneryObjectType.Runway) {
                if (EditRunway(selected)) {
                    return;
                }
            }

            if (selected.Type == SceneryObjectType.Model) {
                EditModel(selected);
                return;
            }

            // On FSX-based sims, a locked object that got this far (only possible in the Navaids
            // lister) is editable only if it is a VOR, NDB, waypoint or ILS flagged OnAirport; a
            // true result here ends the edit.
            if (FSEnvironment.FsxBased) {
                if (selected.LockStatus == LockStatus.Locked) {
                    if (CanEditFsxStockNavaid(selected)) {
                        return;
                    }
                }
            }

            if (selected.Type == SceneryObjectType.Com) {
                EditCom(selected);

                return;
            }

            // Generic path. The object's map shape, if any, is captured before the shared property
            // dialog opens, so the edit can be undone in one step.
            var syriTiaShapeBase = (SYRITIAShapeBase) selected.Tag;
            // A fresh StateGroup holds this item's state from before the property dialog, and goes
            // on the undo stack as an edit from the map does.
            G.Group = new StateGroup();
            if (syriTiaShapeBase != null) {
                syriTiaShapeBase.Do(true);
                G.Group.AddItem(new ObjectState(syriTiaShapeBase, SYRITIAStateType.Update));
            }

            // The dialog's changes go into G.Group, which is then pushed to the undo manager as
            // one step and replaced with a fresh, empty group so later edits do not add to it.
            G.PropertyDialog.LoadProperties(false);
            DialogHelper.ShowPropertyDialog(this);
            G.UndoRedoManager.Do(G.Group);
            G.Group = new StateGroup();
            Focus();

            // Redraws the shape and each of its child shapes, so changed properties show on the
            // map.
            if (syriTiaShapeBase != null) {
                syriTiaShapeBase.Draw(DrawType.Normal);

                if (syriTiaShapeBase.Items.Count > 0) {
                    foreach (var syriTiaShapeBase2 in syriTiaShapeBase.Items) {
                        syriTiaShapeBase2.Draw(DrawType.Normal);
                    }
                }
            }

            // Refreshes the row's text from the edited object.
            UpdateListObject(0);
        }

        /// <summary>
        /// Returns true, meaning the edit was handled, whenever the first globally selected shape
        /// is a custom ground shape, whether or not the user changed anything. Its state before the
        /// edit is saved first. If EditProperties reports a change, the list is marked dirty and
        /// the saved state goes on the undo stack; otherwise the group is discarded.
        /// </summary>
        private bool EditCustomGroundObject() {
            var iCustomGroundShape = G.Selection.FirstSelected as ICustomGroundShape;

            if (iCustomGroundShape == null) {
                return false;
            }

            G.Group = new StateGroup();
            G.Group.AddItem(new ObjectState(G.Selection.FirstSelected, SYRITIAStateType.Update));

            if (iCustomGroundShape.EditProperties()) {
                if (ListIsDirty != null) {
                    ListIsDirty();
                }

                G.UndoRedoManager.Do(G.Group);
            } else {
                G.Group = new StateGroup();
            }

            UpdateListObject(0);

            return true;
        }

        /// <summary>
        /// Rebuilds the display view of the selected row at the given index, then redraws that row.
        /// Navaid types use their own view builders. ILS objects are handled as Vor, the same class
        /// the VOR case uses. Every other type regenerates its generic "Lister" view and gets a
        /// library name through NameLibraryObject.
        /// </summary>
        private void UpdateListObject(int index) {
            var fSPropertiesView = (FSPropertiesView) objectList1.SelectedObjects[index];
            var sceneryObject = GetSceneryObjectFromList(fSPropertiesView);

            switch (sceneryObject.Type) {
                case SceneryObjectType.Ils:
                    GetIlsView((Vor) sceneryObject, fSPropertiesView);
                    break;
                case SceneryObjectType.Ndb:
                    GetNdbView(fSPropertiesView, (Ndb) sceneryObject);
                    break;
                case SceneryObjectType.Marker:
                    GetMarkerView(fSPropertiesView, (Marker) sceneryObject);
                    break;
                case SceneryObjectType.Vor:
                    GetVorView(fSPropertiesView, (Vor) sceneryObject);
                    break;
                case SceneryObjectType.Tacan:
                    GetTacanView(fSPropertiesView, (Tacan) sceneryObject);
                    break;
                default:
                    sceneryObject.GenerateView("Lister");
                    NameLibraryObject(fSPropertiesView);
                    break;
            }

            objectList1.RefreshObject(objectList1.SelectedObjects[index]);
        }

        /// <summary>
        /// Opens the com properties dialog in edit mode with the list from GetValidComList. The
        /// change event is attached only while the dialog is shown. Non-com objects are ignored.
        /// </summary>
        private void EditCom(SceneryBase selected) {
            if (selected.Type != SceneryObjectType.Com) {
                return;
            }

            var com = (AirportRecord.Com) selected;

            using (var dlg = new ComProperties(com, ComChangeType.Edit, GetValidComList())) {
                dlg.ComPropertiesChanged += OnComPropertiesComPropertiesChanged;
                DialogHelper.ShowDialog(this, dlg);
                dlg.ComPropertiesChanged -= OnComPropertiesComPropertiesChanged;
            }

            Focus();
        }

        /// <summary>
        /// Returns true when the edit must stop. Only VOR, NDB, waypoint and ILS objects can return
        /// false, and only when OnAirport is set. Markers and all other types always return true.
        /// </summary>
        private bool CanEditFsxStockNavaid(SceneryBase selected) {
            var flag = false;

            switch (selected.Type) {
                case SceneryObjectType.Vor:
                    var vor = (Vor) selected;
                    flag = vor.OnAirport;
                    break;
                case SceneryObjectType.Ndb:
                    var ndb = (Ndb) selected;
                    flag = ndb.OnAirport;
                    break;
                case SceneryObjectType.Waypoint:
                    var waypoint = (Waypoint) selected;
                    flag = waypoint.OnAirport;
                    break;
                case SceneryObjectType.Ils:
                    var ils = (Vor) selected;
                    flag = ils.OnAirport;
                    break;
                case SceneryObjectType.Marker:
                    break;
            }

            return !flag;
        }

        /// <summary>
        /// Shows the model data dialog; its ModelDataEdited event copies the result back through
        /// OnModelDataEdited.
        /// </summary>
        private void EditModel(SceneryBase selected) {
            var model = (Model) selected;

            using (var dlg = new EditModelData(model)) {
                dlg.ModelDataEdited += OnModelDataEdited;
                DialogHelper.ShowDialog(this, dlg);
                dlg.ModelDataEdited -= OnModelDataEdited;
            }
        }

        /// <summary>
        /// Returns false for a runway that is not a crosswind runway, so the caller uses the shared
        /// property dialog. A crosswind runway opens its own dialog, which is loaded with the
        /// runway, the decimal longitude of the current airport's reference point and the Edit
        /// mode, and true is returned.
        /// </summary>
        private bool EditRunway(SceneryBase selected) {
            var runway = (AirportRecord.Runway) selected;

            if (!runway.CrossWind) {
                return false;
            }

            using (var dlg = new CrossWindProperties()) {
                dlg.RunwayUpdated += CrossWindPropertiesRunwayUpdated;
                dlg.LoadData(runway, FSEnvironment.CurrentAirport.ARP.Longitude.Decimal,
                             CrossWindRunwayChangeType.Edit);
                DialogHelper.ShowDialog(this, dlg);
                dlg.RunwayUpdated -= CrossWindPropertiesRunwayUpdated;
            }

            Focus();

            return true;
        }

        /// <summary>
        /// Raises OpenApproach with the approach, or with null when called from DeleteApproach to
        /// clear the approach editor. Only an edit closes this window; a delete keeps the lister
        /// open so it can go on removing rows.
        /// </summary>
        private void EditOrDeleteApproach(SceneryBase selected, bool editApproach) {
            if (OpenApproach != null) {
                OpenApproach((AirportRecord.Approach) selected);
            }

            if (editApproach) {
                Close();
            }
        }

        /// <summary>
        /// Returns true, telling the caller to stop, for every type except Com, Model, Runway and
        /// Approach, because those four can be edited without a map shape.
        /// </summary>
        private bool ProcessNullTag(SceneryBase selected) {
            var result = selected.Type != SceneryObjectType.Com && selected.Type != SceneryObjectType.Model &&
                         selected.Type != SceneryObjectType.Runway && selected.Type != SceneryObjectType.Approach;

            return result;
        }

        /// <summary>
        /// Applies an edited name and comment to the model of the first selected row, refreshes
        /// that row, and marks the airport for recompilation. Nothing is done if no row is selected
        /// or the first row is null.
        /// </summary>
        private void OnModelDataEdited(Model model) {
            if (objectList1.SelectedObjects.Count == 0) {
                return;
            }

            if (objectList1.SelectedObjects[0] == null) {
                return;
            }

            var fSPropertiesView = (FSPropertiesView) objectList1.SelectedObjects[index: 0];
            var model2 = (Model) fSPropertiesView.SceneryObject;

            model2.Name = model.Name;
            model2.Comment = model.Comment;
            UpdateListObject(index: 0);

            G.CurrentProjectSettings.CompileAirport = true;
        }

        /// <summary>
        /// Does nothing when no row is selected.
        /// </summary>
        private void DeleteItemsFromList() {
            if (objectList1.SelectedObjects.Count == 0) {
                return;
            }

            DeleteProcess();
        }

        /// <summary>
        /// Deletes the selected rows, handling each list type differently. If any row fails
        /// CanBeDeleted, the user is warned once and may cancel. Each handler checks CanBeDeleted
        /// again, so rows that cannot be deleted are skipped and the others are deleted.
        /// </summary>
        private void DeleteProcess() {
            var prompted = true;

            foreach (var selected in objectList1.SelectedObjects) {
                var sceneryObject = GetSceneryObjectFromList(selected);

                if (!sceneryObject.CanBeDeleted()) {
                    prompted = false;
                }
            }

            if (!prompted) {
                var result =
                    MessageBox.Show(
                        @"One or more selected items cannot be deleted.  This may be because it is a stock item or because you have locked it yourself.  To delete those items that can be deleted click OK.  To cancel the deletion click Cancel.",
                        @"Delete Objects", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk);

                if (result == DialogResult.Cancel) {
                    return;
                }
            }

            // Indexes run from last to first, so removing a row never shifts the rows still to be
            // visited, which all sit at lower indexes.
            var num = objectList1.SelectedObjects.Count;
            int i;

            switch (selectedListType) {
                case ListType.Approaches:
                    for (i = num - 1; i >= 0; i--) {
                        DeleteApproach(i);
                    }

                    G.CurrentProjectSettings.CompileAirport = true;

                    break;
                case ListType.Comms:
                    for (i = num - 1; i >= 0; i--) {
                        DeleteCom(i);
                    }

                    G.CurrentProjectSettings.CompileAirport = true;

                    break;
                case ListType.Models:
                    for (i = num - 1; i >= 0; i--) {
                        DeleteModel(i);
                    }

                    G.CurrentProjectSettings.CompileAirport = true;

                    break;
                case ListType.TaxiDesignators:
                    for (i = num - 1; i >= 0; i--) {
                        DeleteTaxiDesignator(i);
                    }

                    G.CurrentProjectSettings.CompileAirport = true;

                    break;
                // Map objects are not detached here. Their shapes are gathered into
                // syritiaSelectedItems and passed in one batch to the DeleteObject event.
                default:
                    syritiaSelectedItems = new List<SYRITIAShapeBase>();

                    for (i = num - 1; i >= 0; i--) {
                        DeleteSceneryObject(i);
                    }

                    if (DeleteObject != null) {
                        DeleteObject(syritiaSelectedItems);
                    }

                    break;
            }

            // The count label shows how many rows remain after the deletes.
            listCount.Text = $"{objectList1.Items.Count}";
        }

        /// <summary>
        /// Adds the row's map shape to the batch for the DeleteObject event and removes the row
        /// from the list. The scenery object itself is left in its parent.
        /// </summary>
        private void DeleteSceneryObject(int index) {
            var sceneryObject = GetSceneryObjectFromList(objectList1.SelectedObjects[index]);

            if (!sceneryObject.CanBeDeleted()) {
                return;
            }

            syritiaSelectedItems.Add((SYRITIAShapeBase) sceneryObject.Tag);
            objectList1.RemoveObject(objectList1.SelectedObjects[index]);
        }

        /// <summary>
        /// Detaches the com from its parent's items, removes its row, and raises ComChanged once
        /// for each com deleted.
        /// </summary>
        private void DeleteCom(int index) {
            var selected = GetSceneryObjectFromList(objectList1.SelectedObjects[index]);

            if (!selected.CanBeDeleted()) {
                return;
            }

            selected.Parent.Items.Remove(selected);
            objectList1.RemoveObject(objectList1.SelectedObjects[index]);

            if (ComChanged != null) {
                ComChanged();
            }
        }

        /// <summary>
        /// Deletes a taxi name and renumbers the taxi paths that point at names by index. The entry
        /// at index 0 with an empty name is never deleted, because paths whose name is removed are
        /// pointed to index 0.
        /// </summary>
        private void DeleteTaxiDesignator(int index) {
            var fSPropertiesView = (FSPropertiesView) objectList1.SelectedObjects[index];

            var taxiwayName = (AirportRecord.TaxiwayName) fSPropertiesView.SceneryObject;

            if (!taxiwayName.CanBeDeleted()) {
                return;
            }

            if (taxiwayName.Index == 0 && taxiwayName.TaxiName == string.Empty) {
                return;
            }

            // Empty collections are used if the airport has none of that kind. If there are
            // several, the last one found in the airport's items is used.
            var taxiNameCollection = new AirportRecord.TaxiNameCollection();
            var taxiPathCollection = new AirportRecord.TaxiPathCollection();

            var items1 = FSEnvironment.CurrentAirport.Items;

            foreach (var selected in items1) {
                if (selected.Type == SceneryObjectType.TaxiNameCollection) {
                    taxiNameCollection = (AirportRecord.TaxiNameCollection) selected;
                }

                if (selected.Type == SceneryObjectType.TaxiwayPathCollection) {
                    taxiPathCollection = (AirportRecord.TaxiPathCollection) selected;
                }
            }

            var count = taxiPathCollection.Items.Count;

            // Example: deleting index 3 sets paths on 3 to 0, moves paths on 5 to 4, and leaves
            // paths on 2 alone. A path just set to 0 is not above 3, so it is not decremented.
            for (var i = 0; i < count; i++) {
                var taxiwayPath = (TaxiwayPath) taxiPathCollection.Items[i];

                if (taxiwayPath.TaxiNameIndex == taxiwayName.Index) {
                    taxiwayPath.TaxiNameIndex = 0;
                }

                if (taxiwayPath.TaxiNameIndex > taxiwayName.Index) {
                    taxiwayPath.TaxiNameIndex--;
                }
            }

            taxiNameCollection.Items.Remove(taxiwayName);
            objectList1.RemoveObject(objectList1.SelectedObjects[index]);

            // Renumbering the remaining names by position closes the gap left by the removal, in
            // step with the decrement given to the path indexes above.
            var num2 = taxiNameCollection.Items.Count;

            for (var j = 0; j < num2; j++) {
                var taxiNameCollection2 = (AirportRecord.TaxiwayName) taxiNameCollection.Items[j];
                taxiNameCollection2.Index = j;
            }

            if (TaxiDesignatorChanged != null) {
                TaxiDesignatorChanged(taxiNameCollection);
            }
        }

        /// <summary>
        /// Deletes an approach. If it is the one open in the approach editor, the user must
        /// confirm; Yes clears the editor first, and No skips only this approach while the loop in
        /// DeleteProcess goes on.
        /// </summary>
        private void DeleteApproach(int index) {
            var selected = GetSceneryObjectFromList(objectList1.SelectedObjects[index]);

            if (!selected.CanBeDeleted()) {
                return;
            }

            var approach = (AirportRecord.Approach) selected;

            if (approach.Name == G.ApproachInEditor) {
                var result1 =
                    MessageBox.Show(
                        "You are about to delete the approach that is currently in the editor.  If you proceed the editor will also be cleared.\n\nProceed with Delete?",
                        @"Delete Approach", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation);

                switch (result1) {
                    case DialogResult.Yes:
                        EditOrDeleteApproach(null, false);
                        break;
                    case DialogResult.No:
                        return;
                }
            }

            // Detaches the approach from its parent and removes its map shapes, then removes its
            // row.
            DeleteObjectSafely(approach);
            objectList1.RemoveObject(objectList1.SelectedObjects[index]);

            if (ListIsDirty != null) {
                ListIsDirty();
            }

            G.CurrentProjectSettings.CompileAirport = true;
        }

        /// <summary>
        /// Deletes a user model only when U.ObjectCountByGuid finds no placed instances of it in
        /// the scenery file. Otherwise it tells the user how many instances must be deleted first,
        /// and the model is kept.
        /// </summary>
        private void DeleteModel(int index) {
            var fSPropertiesView = (FSPropertiesView) objectList1.SelectedObjects[index];
            var model = (Model) fSPropertiesView.SceneryObject;

            if (!model.CanBeDeleted()) {
                return;
            }

            var count = U.ObjectCountByGuid(FSEnvironment.SceneryFile, model.Guid);

            if (count > 0) {
                MessageBox.Show(
                    $"There are {count} instances of this model in the scenery.\r\nYou must delete them before deleting the model",
                    @"Delete Model", MessageBoxButtons.OK, MessageBoxIcon.Hand);

                return;
            }

            DeleteObjectSafely(model);
            objectList1.RemoveObject(objectList1.SelectedObjects[index]);
            // U.GetUserModelList is called for the current airport after the model has been
            // detached from it.
            U.GetUserModelList(FSEnvironment.CurrentAirport);

            if (ListIsDirty != null) {
                ListIsDirty();
            }
        }

        /// <summary>
        /// Detaches the object from its parent's item list, then removes its shapes from the map
        /// layers.
        /// </summary>
        private void DeleteObjectSafely(SceneryBase selected) {
            selected.Parent.Items.Remove(selected);
            // What it and its items draw leaves the map with it.
            DrawingServices.ShapesOf(selected).ForEach(G.Layers.RemoveShapeFromLayer);
        }

        /// <summary>
        /// Records the Delete status before the delete runs.
        /// </summary>
        private void OnDeleteClick(object sender, EventArgs e) {
            listStatus = ListStatus.Delete;
            DeleteItemsFromList();
        }
    }
}
