/*
 * Lets the user browse airport scenery objects as rows of objectList1, where each row is an
 * FSPropertiesView wrapping a SceneryBase whose Tag holds its drawn SYRITIAShapeBase shape. Each
 * selection change recomputes the Edit and Delete buttons, shows previews for signs, buildings and
 * library objects, and raises events such as ListSelectionChanged and TaxinameChanged to
 * subscribers outside the form. Adding goes through modal dialogs whose callbacks attach the new
 * object to FSEnvironment.CurrentAirport, call GenerateView("Lister") and then add
 * GetView("Lister") as a row, so a view is always generated before it is fetched. Several handlers
 * choose their branch from the shared selectedListType field, and most changes end by raising
 * ListIsDirty or ComChanged or by setting the CompileAirport flag.
 */
using System.Linq;

namespace WelnoVex.AirportDesignEditor.Listers {
    public partial class Lister : System.Windows.Forms.Form {
        /// <summary>
        /// Replaces the global editor selection with the shapes behind the selected rows and then
        /// closes the form. Every selected object's Tag must hold a SYRITIAShapeBase, because it is
        /// cast without a check.
        /// </summary>
        private void GenerateSelection() {
            // The global selection is cleared before the empty check, so with no rows selected it
            // ends up empty and the form stays open.
            WelnoVex.AirportDesignEditor.Helpers.G.Selection.ClearAll();
            if (objectList1.SelectedObjects.Count == 0) {
                return;
            }
            foreach (object selected in objectList1.SelectedObjects) {
                WelnoVex.Flightsim.Scenery.SceneryObject.SceneryBase sceneryObject = GetSceneryObjectFromList(selected);
                WelnoVex.AirportDesignEditor.Shapes.SYRITIAShapeBase shape = (WelnoVex.AirportDesignEditor.Shapes.SYRITIAShapeBase)sceneryObject.Tag;
                shape.Selected(true);
                WelnoVex.AirportDesignEditor.Helpers.G.Selection.Add(shape);
            }
            Close();
        }
        /// <summary>
        /// Applies a pending row reorder for the approach, runway or parking list; for any other
        /// list type only the flag is cleared.
        /// </summary>
        private void ProcessReorder() {
            if (!reOrdered) {
                return;
            }
            switch (selectedListType) {
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.Approaches:
                ReOrderApproaches();
                break;
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.Runways:
                ReOrderRunways();
                break;
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.Parking:
                ReOrderParking();
                break;
            }
            // Clearing the flag makes a second call do nothing until the rows are reordered again.
            reOrdered = false;
        }
        /// <summary>
        /// Unwraps a row into its scenery object; a row that is not an FSPropertiesView throws
        /// InvalidCastException here.
        /// </summary>
        private WelnoVex.Flightsim.Scenery.SceneryObject.SceneryBase GetSceneryObjectFromList(object selectedObject) {
            WelnoVex.Flightsim.Types.FSPropertiesView view = (WelnoVex.Flightsim.Types.FSPropertiesView)selectedObject;
            return view.SceneryObject;
        }
        /// <summary>
        /// Decides whether Edit is enabled. One selected row uses the U.CanEdit result; several
        /// rows need multiEditAllowed and then a single editable row is enough, e.g. three rows
        /// where only the second passes CanEdit still enable Edit.
        /// </summary>
        private bool SetEditButton() {
            if (objectList1.SelectedObjects.Count == 0) {
                return false;
            }
            // The validity checks look only at the first selected row: an invalid custom ground
            // line or polygon there disables Edit for the whole selection.
            WelnoVex.Flightsim.Types.FSPropertiesView view = (WelnoVex.Flightsim.Types.FSPropertiesView)objectList1.SelectedObjects[0];
            WelnoVex.Flightsim.Scenery.SceneryObject.SceneryBase sceneryObject = view.SceneryObject;
            if (sceneryObject.Type == WelnoVex.Flightsim.Enumerations.SceneryObjectType.CustomGroundLine) {
                WelnoVex.Flightsim.Scenery.SceneryElement.CustomGroundLine groundLine = (WelnoVex.Flightsim.Scenery.SceneryElement.CustomGroundLine)sceneryObject;
                if (!groundLine.IsValid) {
                    return false;
                }
            }
            if (sceneryObject.Type == WelnoVex.Flightsim.Enumerations.SceneryObjectType.CustomGroundPoly) {
                WelnoVex.Flightsim.Scenery.SceneryElement.CustomGroundPoly groundPoly = (WelnoVex.Flightsim.Scenery.SceneryElement.CustomGroundPoly)sceneryObject;
                if (!groundPoly.IsValid) {
                    return false;
                }
            }
            if (objectList1.SelectedObjects.Count == 1) {
                return WelnoVex.AirportDesignEditor.Helpers.U.CanEdit(GetSceneryObjectFromList(objectList1.SelectedObjects[0]));
            }
            if (!multiEditAllowed) {
                return false;
            }
            foreach (object selected in objectList1.SelectedObjects) {
                if (WelnoVex.AirportDesignEditor.Helpers.U.CanEdit(GetSceneryObjectFromList(selected))) {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Same rule for Delete: one row uses its own CanBeDeleted, several rows need
        /// multiDeleteAllowed plus at least one deletable row; no ground line or polygon validity
        /// check is made here.
        /// </summary>
        private bool SetDeleteButton() {
            if (objectList1.SelectedObjects.Count == 0) {
                return false;
            }
            if (objectList1.SelectedObjects.Count == 1) {
                return GetSceneryObjectFromList(objectList1.SelectedObjects[0]).CanBeDeleted();
            }
            if (!multiDeleteAllowed) {
                return false;
            }
            foreach (object selected in objectList1.SelectedObjects) {
                if (GetSceneryObjectFromList(selected).CanBeDeleted()) {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Runs on every selection change and sets up the panel from the first selected row only;
        /// the other selected rows affect just the button states and selectInDisplay.
        /// </summary>
        private void OnObjectListSelectedIndexChanged(object sender, System.EventArgs e) {
            // The preview is hidden first so that only the building and library object branches
            // below can show it again.
            sceneryObjectImage.Visible = false;
            sceneryObjectImage.BorderStyle = System.Windows.Forms.BorderStyle.None;
            edit.Enabled = SetEditButton();
            delete.Enabled = SetDeleteButton();
            // An empty selection stops here, so selectInDisplay keeps its previous state and
            // listCount is not refreshed.
            if (objectList1.SelectedObjects.Count == 0) {
                return;
            }
            // Lists of the types named below never enable selectInDisplay; every other type
            // enables it only with two or more rows selected, e.g. one selected runway leaves it
            // off and two turn it on.
            switch (selectedListType) {
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.Approaches:
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.Comms:
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.HiddenObjects:
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.Models:
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.NearbyAirports:
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.TaxiDesignators:
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.Waypoints:
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.SceneryBase:
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.NotSet:
                selectInDisplay.Enabled = false;
                break;
            default:
                selectInDisplay.Enabled = objectList1.SelectedObjects.Count > 1;
                break;
            }
            WelnoVex.Flightsim.Types.FSPropertiesView view = (WelnoVex.Flightsim.Types.FSPropertiesView)objectList1.SelectedObjects[0];
            WelnoVex.Flightsim.Scenery.SceneryObject.SceneryBase selected = view.SceneryObject;
            // Each branch that centers the display does so only when CanCenterOnObject passes,
            // handing over the shape from Tag, the zoomFactor value as a float and the useZoom
            // choice.
            switch (selected.Type) {
            case WelnoVex.Flightsim.Enumerations.SceneryObjectType.TaxiwaySign:
                WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwaySign sign = (WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwaySign)selected;
                // taxiSignImage gets the parsed symbol image only when parsing reports Ok; any
                // other status clears it to null.
                WelnoVex.AirportDesignEditor.Helpers.TaxiSignArgs signArgs = WelnoVex.AirportDesignEditor.Helpers.U.ParseTaxisign(sign.Label, 0.5);
                taxiSignImage.Image = signArgs.ParseStatus == WelnoVex.Flightsim.Enumerations.TaxiSignParseStatus.Ok ? signArgs.Symbols : null;
                if (CanCenterOnObject(selected)) {
                    ListSelectionChanged((WelnoVex.AirportDesignEditor.Shapes.SYRITIAShapeBase)selected.Tag, (float)zoomFactor.Value, useZoom.Checked);
                }
                break;
            case WelnoVex.Flightsim.Enumerations.SceneryObjectType.GenericBuilding:
                WelnoVex.Flightsim.Scenery.SceneryObject.SceneryObject building = (WelnoVex.Flightsim.Scenery.SceneryObject.SceneryObject)selected;
                // The preview path is the version folder, then GenericBuildings, then the object
                // ID in braces with a .jpg extension; a missing file leaves the preview hidden.
                string imagePath = WelnoVex.Flightsim.Helpers.FSEnvironment.VersionFolder + "\\GenericBuildings\\{" + building.ObjectID() + "}.jpg";
                if (System.IO.File.Exists(imagePath)) {
                    sceneryObjectImage.Visible = true;
                    // Reading the bytes first and decoding from a MemoryStream leaves the loaded
                    // image with no handle on the file on disk.
                    byte[] imageData = System.IO.File.ReadAllBytes(imagePath);
                    System.IO.MemoryStream imageStream = new System.IO.MemoryStream(imageData);
                    sceneryObjectImage.Image = System.Drawing.Image.FromStream(imageStream);
                }
                if (CanCenterOnObject(selected)) {
                    ListSelectionChanged((WelnoVex.AirportDesignEditor.Shapes.SYRITIAShapeBase)selected.Tag, (float)zoomFactor.Value, useZoom.Checked);
                }
                break;
            case WelnoVex.Flightsim.Enumerations.SceneryObjectType.LibraryObject:
                // The preview is made visible before the lookup, so it shows whatever
                // GetLibraryObjectImage returns for the record's GUID.
                sceneryObjectImage.Visible = true;
                System.Guid libraryGuid = default(System.Guid);
                // If several children are library objects, the last one's GUID is used; with none,
                // libraryGuid keeps its default value.
                foreach (WelnoVex.Flightsim.Scenery.SceneryObject.SceneryBase child in selected.Items) {
                    if (child.Type == WelnoVex.Flightsim.Enumerations.SceneryObjectType.LibraryObject) {
                        WelnoVex.Flightsim.Scenery.SceneryObject.LibraryObject libraryObject = (WelnoVex.Flightsim.Scenery.SceneryObject.LibraryObject)child;
                        libraryGuid = libraryObject.GUID;
                    }
                }
                WelnoVex.Flightsim.Types.FSLibraryObjectRecord record = WelnoVex.AirportDesignEditor.Helpers.U.GetLibraryObjectRecord(libraryGuid);
                sceneryObjectImage.Image = WelnoVex.AirportDesignEditor.Helpers.U.GetLibraryObjectImage(record.GUID);
                if (CanCenterOnObject(selected)) {
                    ListSelectionChanged((WelnoVex.AirportDesignEditor.Shapes.SYRITIAShapeBase)selected.Tag, (float)zoomFactor.Value, useZoom.Checked);
                }
                break;
            case WelnoVex.Flightsim.Enumerations.SceneryObjectType.TaxiwayName:
                WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayName taxiwayName = (WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayName)selected;
                // Taxiway names are not centered; a Link-type SYRITIATaxiname carrying the row's
                // index and name is raised through TaxinameChanged, when something subscribes.
                SYRITIATaxiname taxiname = new SYRITIATaxiname(WelnoVex.AirportDesignEditor.Enumerations.SYRITIATaxinameType.Link, taxiwayName.Index, taxiwayName.TaxiName);
                if (TaxinameChanged != null) {
                    TaxinameChanged(taxiname);
                }
                break;
            case WelnoVex.Flightsim.Enumerations.SceneryObjectType.Runway:
                WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.Runway runway = (WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.Runway)selected;
                // Crosswind runways show Delete and are not centered; other runways hide Delete
                // and may be centered. Only visibility changes here, while Enabled still comes
                // from SetDeleteButton above.
                if (runway.CrossWind) {
                    delete.Visible = true;
                } else {
                    delete.Visible = false;
                    if (CanCenterOnObject(selected)) {
                        ListSelectionChanged((WelnoVex.AirportDesignEditor.Shapes.SYRITIAShapeBase)selected.Tag, (float)zoomFactor.Value, useZoom.Checked);
                    }
                }
                break;
            // Parking rows get no preview and are not centered.
            case WelnoVex.Flightsim.Enumerations.SceneryObjectType.TaxiwayParking:
                break;
            case WelnoVex.Flightsim.Enumerations.SceneryObjectType.CustomGroundPoly:
            case WelnoVex.Flightsim.Enumerations.SceneryObjectType.CustomGroundLine:
                if (CanCenterOnObject(selected)) {
                    ListSelectionChanged((WelnoVex.AirportDesignEditor.Shapes.SYRITIAShapeBase)selected.Tag, (float)zoomFactor.Value, useZoom.Checked);
                }
                // Ground polygons and lines also enable setDefaultDrawFlags after any centering.
                setDefaultDrawFlags.Enabled = objectList1.SelectedObjects.Count > 0;
                break;
            // Approach rows likewise get no preview and no centering.
            case WelnoVex.Flightsim.Enumerations.SceneryObjectType.Approach:
                break;
            default:
                if (CanCenterOnObject(selected)) {
                    ListSelectionChanged((WelnoVex.AirportDesignEditor.Shapes.SYRITIAShapeBase)selected.Tag, (float)zoomFactor.Value, useZoom.Checked);
                }
                break;
            }
            // The image visibility checkbox mirrors the first selected image's Visible flag; Image
            // rows reach this point through the default branch above.
            if (selected.Type == WelnoVex.Flightsim.Enumerations.SceneryObjectType.Image) {
                imageVisible.Checked = selected.Visible;
            }
            // listCount shows the total number of rows in the list, not the number selected.
            listCount.Text = string.Format("{0}", objectList1.Items.Count);
        }
        /// <summary>
        /// Centering needs at least one ListSelectionChanged subscriber and the centerOnObject box
        /// ticked.
        /// </summary>
        private bool CanCenterOnObject(WelnoVex.Flightsim.Scenery.SceneryObject.SceneryBase selected) {
            return ListSelectionChanged != null && centerOnObject.Checked;
        }
        /// <summary>
        /// Double-clicking a row takes the same path as the Edit button.
        /// </summary>
        private void OnObjectListDoubleClick(object sender, System.EventArgs e) {
            EditItemsFromList();
        }
        /// <summary>
        /// Hides the optional controls and restores the Edit, Add and Delete captions; Edit and
        /// Delete are also disabled, so they stay off until a selection change runs SetEditButton
        /// and SetDeleteButton again.
        /// </summary>
        private void HideControls() {
            edit.Visible = false;
            edit.Enabled = false;
            edit.Text = "Edit";
            add.Visible = false;
            add.Text = "Add";
            delete.Visible = false;
            delete.Enabled = false;
            delete.Text = "Delete";
            imageVisible.Visible = false;
            taxiSignImage.Visible = false;
            setOriginalParkingOrder.Visible = false;
            setRandomParkingOrder.Visible = false;
            setDefaultDrawFlags.Visible = false;
            sceneryObjectImage.Visible = false;
        }
        private void ExportClick(object sender, System.EventArgs e) {
            // The export dialog reads its rows from objectList1 and is disposed when the using
            // block ends.
            using (ListExportOptions exportOptions = new ListExportOptions(objectList1)) {
                WelnoVex.AirportDesignEditor.Helpers.DialogHelper.ShowDialog(this, exportOptions);
            }
        }
        /// <summary>
        /// Routes Add by list type. listStatus is set to Add before the switch, so it changes even
        /// for Approaches, where nothing is added.
        /// </summary>
        private void OnAddButtonClick(object sender, System.EventArgs e) {
            listStatus = WelnoVex.AirportDesignEditor.Enumerations.ListStatus.Add;
            switch (selectedListType) {
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.Approaches:
                break;
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.TaxiDesignators:
                AddTaxiname();
                break;
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.Comms:
                AddComProperties();
                break;
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.Models:
                AddModel();
                break;
            // For Images, Add sends the selected image's shape to the back instead of creating
            // anything; each guard that returns early also skips the CompileAirport flag below.
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.Images:
                if (objectList1.SelectedItems.Count == 0) {
                    return;
                }
                if (objectList1.SelectedObject == null) {
                    return;
                }
                WelnoVex.Flightsim.Types.FSPropertiesView view = (WelnoVex.Flightsim.Types.FSPropertiesView)objectList1.SelectedObjects[0];
                WelnoVex.Flightsim.Scenery.SceneryObject.SceneryBase image = view.SceneryObject;
                if (image.Type != WelnoVex.Flightsim.Enumerations.SceneryObjectType.Image) {
                    return;
                }
                if (image.Tag == null) {
                    return;
                }
                WelnoVex.AirportDesignEditor.Shapes.SYRITIAShapeBase shape = (WelnoVex.AirportDesignEditor.Shapes.SYRITIAShapeBase)image.Tag;
                shape.MoveToBack();
                this.ActiveControl = objectList1;
                break;
            case WelnoVex.AirportDesignEditor.Enumerations.ListType.Runways:
                AddCrossWindRunway();
                break;
            }
            // Every path that reaches here, including Approaches and list types with no case,
            // marks the airport for compiling.
            WelnoVex.AirportDesignEditor.Helpers.G.CurrentProjectSettings.CompileAirport = true;
            this.ActiveControl = objectList1;
        }
        /// <summary>
        /// Takes the airport's TaxiNameCollection; if several exist the last one wins, and if none
        /// exists a new empty collection is used that is never added to the airport.
        /// </summary>
        private void AddTaxiname() {
            WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.TaxiNameCollection taxiNames = new WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.TaxiNameCollection();
            foreach (WelnoVex.Flightsim.Scenery.SceneryObject.SceneryBase item in WelnoVex.Flightsim.Helpers.FSEnvironment.CurrentAirport.Items) {
                if (item.Type == WelnoVex.Flightsim.Enumerations.SceneryObjectType.TaxiNameCollection) {
                    taxiNames = (WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.TaxiNameCollection)item;
                }
            }
            // Cast throws InvalidCastException during ToList if the collection holds any item that
            // is not a TaxiwayName.
            System.Collections.Generic.List<WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayName> names = taxiNames.Items.Cast<WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayName>().ToList();
            // The limit counts existing names: with 255 present the dialog never opens, while with
            // 254 one more can be added.
            if (names.Count >= 255) {
                System.Windows.Forms.MessageBox.Show("You have 255 taxi designators assigned.  This is the maximum number accepted by the compiler so you cannot add another one.  If you need to do this then you will have to find a way to remove one or more existing designators.", "Taxiway Designators", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                return;
            }
            AddTaxiName addDialog = new AddTaxiName(names, WelnoVex.Flightsim.Helpers.FSEnvironment.CurrentAirport);
            // Each name the dialog reports becomes a new row through OnInfoTaxinameAdded while the
            // dialog is still open.
            addDialog.TaxinameAdded += new AddTaxinameDelegate(OnInfoTaxinameAdded);
            addDialog.ShowDialog();
            this.Focus();
            // TaxiDesignatorChanged fires after the dialog closes whether or not a name was added.
            if (TaxiDesignatorChanged != null) {
                TaxiDesignatorChanged(taxiNames);
            }
        }
        private void OnInfoTaxinameAdded(WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayName name) {
            // The "Lister" view must be generated before GetView can return it for the new row.
            name.GenerateView("Lister");
            objectList1.AddObject(name.GetView("Lister"));
        }
        private void AddCrossWindRunway() {
            // The dialog starts from a blank Runway in Add mode and also receives the airport
            // reference point's longitude in decimal form.
            using (WelnoVex.AirportDesignEditor.ObjectProperties.CrossWindProperties crossWindDialog = new WelnoVex.AirportDesignEditor.ObjectProperties.CrossWindProperties()) {
                crossWindDialog.RunwayUpdated += new WelnoVex.AirportDesignEditor.ObjectProperties.RunwayUpdatedHandler(CrossWindPropertiesRunwayUpdated);
                crossWindDialog.LoadData(new WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.Runway(), WelnoVex.Flightsim.Helpers.FSEnvironment.CurrentAirport.ARP.Longitude.Decimal, WelnoVex.AirportDesignEditor.ObjectProperties.CrossWindRunwayChangeType.Add);
                WelnoVex.AirportDesignEditor.Helpers.DialogHelper.ShowDialog(this, crossWindDialog);
                // Unsubscribing with a fresh delegate instance works because delegates compare
                // equal by target and method.
                crossWindDialog.RunwayUpdated -= new WelnoVex.AirportDesignEditor.ObjectProperties.RunwayUpdatedHandler(CrossWindPropertiesRunwayUpdated);
            }
            this.Focus();
        }
        /// <summary>
        /// Cancel changes nothing. Add attaches the new runway to the current airport and lists it;
        /// Edit copies the heading and both ends' numbers and designators onto the first selected
        /// row's runway, then calls GenerateRunwayID. ListIsDirty fires after both.
        /// </summary>
        private void CrossWindPropertiesRunwayUpdated(WelnoVex.AirportDesignEditor.ObjectProperties.CrossWindRunwayChangedEventArgs e) {
            if (e.SaveOrCancel == WelnoVex.AirportDesignEditor.ObjectProperties.CrossWindRunwayChangeStatus.Cancel) {
                return;
            }
            if (e.AddOrEdit == WelnoVex.AirportDesignEditor.ObjectProperties.CrossWindRunwayChangeType.Add) {
                e.Runway.Parent = WelnoVex.Flightsim.Helpers.FSEnvironment.CurrentAirport;
                WelnoVex.Flightsim.Helpers.FSEnvironment.CurrentAirport.Items.Add(e.Runway);
                e.Runway.GenerateView("Lister");
                objectList1.AddObject(e.Runway.GetView("Lister"));
            } else {
                // The Edit path reads SelectedObjects[0], so a row must still be selected when the
                // dialog reports back.
                WelnoVex.Flightsim.Types.FSPropertiesView view = (WelnoVex.Flightsim.Types.FSPropertiesView)objectList1.SelectedObjects[0];
                WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.Runway runway = (WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.Runway)view.SceneryObject;
                runway.Heading = e.Runway.Heading;
                runway.PrimaryRunwayNumber = e.Runway.PrimaryRunwayNumber;
                runway.PrimaryRunwayDesignator = e.Runway.PrimaryRunwayDesignator;
                runway.SecondaryRunwayNumber = e.Runway.SecondaryRunwayNumber;
                runway.SecondaryRunwayDesignator = e.Runway.SecondaryRunwayDesignator;
                runway.GenerateRunwayID();
            }
            if (ListIsDirty != null) {
                ListIsDirty();
            }
        }
        /// <summary>
        /// The dialog edits a new Com in Add mode, offering the frequency list chosen by
        /// GetValidComList; its result arrives through OnComPropertiesComPropertiesChanged while
        /// the handler is attached.
        /// </summary>
        private void AddComProperties() {
            WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.Com com = new WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.Com();
            using (WelnoVex.AirportDesignEditor.ObjectProperties.ComProperties comDialog = new WelnoVex.AirportDesignEditor.ObjectProperties.ComProperties(com, WelnoVex.AirportDesignEditor.ObjectProperties.ComChangeType.Add, GetValidComList())) {
                comDialog.ComPropertiesChanged += new WelnoVex.AirportDesignEditor.ObjectProperties.ComChangedDelegate(OnComPropertiesComPropertiesChanged);
                WelnoVex.AirportDesignEditor.Helpers.DialogHelper.ShowDialog(this, comDialog);
                comDialog.ComPropertiesChanged -= new WelnoVex.AirportDesignEditor.ObjectProperties.ComChangedDelegate(OnComPropertiesComPropertiesChanged);
            }
            this.Focus();
        }
        /// <summary>
        /// Adds a user model file to the scenery. The file dialog starts in the ModelsPath value
        /// from Settings.ini in the version folder, falling back to the version folder itself.
        /// </summary>
        private void AddModel() {
            AMS.Profile.Ini settings = new AMS.Profile.Ini(WelnoVex.Flightsim.Helpers.FSEnvironment.VersionFolder + "\\Settings.ini");
            WelnoVex.AirportDesignEditor.Helpers.GetPathArgs pathArgs = WelnoVex.AirportDesignEditor.Helpers.DialogHelper.OpenFile("Select Model File", settings.GetValue("PATHS", "ModelsPath", WelnoVex.Flightsim.Helpers.FSEnvironment.VersionFolder), WelnoVex.AirportDesignEditor.Helpers.DialogHelper.MdlFilter);
            this.Focus();
            if (pathArgs.Result == System.Windows.Forms.DialogResult.Cancel) {
                return;
            }
            // The whole file is read into memory, and ModelVersion in the checks below comes from
            // the Model built from these bytes.
            byte[] modelData = System.IO.File.ReadAllBytes(pathArgs.SelectedPath);
            WelnoVex.Flightsim.Scenery.SceneryObject.Model model = new WelnoVex.Flightsim.Scenery.SceneryObject.Model("User Model", modelData, 0, WelnoVex.Flightsim.Helpers.FSEnvironment.CurrentAirport.Parent);
            // Target and model versions must match: an FS9 target rejects FSX models and any other
            // target rejects FS9 models, each with a message and no change made.
            if (WelnoVex.Flightsim.Helpers.FSEnvironment.TargetVersion == WelnoVex.Flightsim.Enumerations.FSVersion.FS9 && model.ModelVersion == "FSX") {
                System.Windows.Forms.MessageBox.Show("This is a FSX Model.\r\nIt cannot be used in FS9", "Wrong Version");
                return;
            }
            if (WelnoVex.Flightsim.Helpers.FSEnvironment.TargetVersion != WelnoVex.Flightsim.Enumerations.FSVersion.FS9 && model.ModelVersion == "FS9") {
                System.Windows.Forms.MessageBox.Show("This is a FS9 Model.\r\nIt cannot be added in SYRITIA for " + WelnoVex.Flightsim.Helpers.FSEnvironment.TargetVersion.ToString(), "Wrong Version");
                return;
            }
            // FS9 models get a new Guid and a fixed name; other models keep their own Guid, and
            // one equal to a model already in the airport's list is refused.
            if (model.ModelVersion == "FS9") {
                model.Guid = System.Guid.NewGuid();
                model.Name = "User Model";
            } else {
                foreach (WelnoVex.Flightsim.Scenery.SceneryObject.Model existing in WelnoVex.AirportDesignEditor.Helpers.U.GetModelList(WelnoVex.Flightsim.Helpers.FSEnvironment.CurrentAirport)) {
                    if (existing.Guid == model.Guid) {
                        System.Windows.Forms.MessageBox.Show("Model is already in List", "Add Model", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
                        return;
                    }
                }
            }
            model.SourceFile = pathArgs.SelectedPath;
            System.IO.FileInfo modelFile = new System.IO.FileInfo(pathArgs.SelectedPath);
            // The folder is stored only after every check passes, so a rejected model leaves the
            // next dialog's start folder unchanged.
            settings.SetValue("PATHS", "ModelsPath", modelFile.DirectoryName);
            using (WelnoVex.AirportDesignEditor.Helpers.EditModelData editDialog = new WelnoVex.AirportDesignEditor.Helpers.EditModelData(model)) {
                editDialog.ModelDataEdited += new WelnoVex.AirportDesignEditor.Helpers.ModelDataEditedHandler(OnModelDataEdited);
                WelnoVex.AirportDesignEditor.Helpers.DialogHelper.ShowDialog(this, editDialog);
                editDialog.ModelDataEdited -= new WelnoVex.AirportDesignEditor.Helpers.ModelDataEditedHandler(OnModelDataEdited);
            }
            // The model is added to SceneryFile once the edit dialog closes; the dialog's result
            // is not read here.
            WelnoVex.Flightsim.Helpers.FSEnvironment.SceneryFile.Items.Add(model);
            WelnoVex.AirportDesignEditor.Helpers.U.GetUserModelList(WelnoVex.Flightsim.Helpers.FSEnvironment.CurrentAirport);
            // With detailed footprints on, the model's triangles are built and the footprint
            // database committed before ListIsDirty is raised.
            if (WelnoVex.Flightsim.Helpers.FSGlobal.DrawDetailedFootprints) {
                model.GetTriangles(true);
                WelnoVex.Flightsim.Helpers.ModelFootprintDatabaseManager.Commit();
            }
            if (ListIsDirty != null) {
                ListIsDirty();
            }
            GetCurrentModelList();
        }
        /// <summary>
        /// Cancel is ignored. The update data is recorded before the branch, so both add and edit
        /// pass through SetLastUpdateData.
        /// </summary>
        private void OnComPropertiesComPropertiesChanged(WelnoVex.AirportDesignEditor.ObjectProperties.ComChangedEventArgs e) {
            if (e.SaveOrCancel == WelnoVex.AirportDesignEditor.ObjectProperties.ComChangeStatus.Cancel) {
                return;
            }
            WelnoVex.AirportDesignEditor.AutoHistory.AutoHistoryServices.SetLastUpdateData(e.Com);
            if (e.AddOrEdit == WelnoVex.AirportDesignEditor.ObjectProperties.ComChangeType.Add) {
                // A new Com gets the current airport as parent and its ICAO code before it is
                // added to the airport and listed.
                e.Com.Parent = WelnoVex.Flightsim.Helpers.FSEnvironment.CurrentAirport;
                e.Com.Airport = WelnoVex.Flightsim.Helpers.FSEnvironment.CurrentAirport.ICAO;
                WelnoVex.Flightsim.Helpers.FSEnvironment.CurrentAirport.Items.Add(e.Com);
                e.Com.GenerateView("Lister");
                objectList1.AddObject(e.Com.GetView("Lister"));
            } else {
                // Edit copies name, frequency and type onto the first selected row's Com and then
                // refreshes that row through UpdateListObject(0).
                WelnoVex.Flightsim.Types.FSPropertiesView view = (WelnoVex.Flightsim.Types.FSPropertiesView)objectList1.SelectedObjects[0];
                WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.Com com = (WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.Com)view.SceneryObject;
                com.ComName = e.Com.ComName;
                com.Frequency = e.Com.Frequency;
                com.ComType = e.Com.ComType;
                UpdateListObject(0);
            }
            // ComChanged and the compile flag follow both the add and the edit path.
            if (ComChanged != null) {
                ComChanged();
            }
            WelnoVex.AirportDesignEditor.Helpers.G.CurrentProjectSettings.CompileAirport = true;
        }
        /// <summary>
        /// MSFS targets get the finer list from GenerateComFreqList0833; every other target gets
        /// the 0.025 list.
        /// </summary>
        private System.Collections.Generic.List<string> GetValidComList() {
            if (WelnoVex.Flightsim.Helpers.FSEnvironment.TargetVersion == WelnoVex.Flightsim.Enumerations.FSVersion.MSFS) {
                return GenerateComFreqList0833();
            }
            return GenerateComFreqList025();
        }
        /// <summary>
        /// Builds text entries from 118.000 upward in steps of 0.025, each formatted to three
        /// decimals: 118.000, 118.025, 118.050 and so on while the running value stays below 137.
        /// </summary>
        private System.Collections.Generic.List<string> GenerateComFreqList025() {
            System.Collections.Generic.List<string> frequencies = new System.Collections.Generic.List<string>();
            double frequency = 118d;
            while (frequency < 137d) {
                frequencies.Add(frequency.ToString("###.000"));
                frequency += 0.025;
            }
            return frequencies;
        }
        /// <summary>
        /// Each loop pass adds four entries spaced 0.005, 0.005 and 0.005, then jumps 0.010, a
        /// total of 0.025 per pass: 118.000, 118.005, 118.010, 118.015, then 118.025. The bound is
        /// checked once per pass, so a pass that starts below 136.975 writes all four of its
        /// entries.
        /// </summary>
        private System.Collections.Generic.List<string> GenerateComFreqList0833() {
            System.Collections.Generic.List<string> frequencies = new System.Collections.Generic.List<string>();
            double frequency = 118d;
            while (frequency < 136.975) {
                frequencies.Add(frequency.ToString("###.000"));
                frequency += 0.005;
                frequencies.Add(frequency.ToString("###.000"));
                frequency += 0.005;
                frequencies.Add(frequency.ToString("###.000"));
                frequency += 0.005;
                frequencies.Add(frequency.ToString("###.000"));
                frequency += 0.01;
            }
            return frequencies;
        }
        private void OnEditClick(object sender, System.EventArgs e) {
            EditItemsFromList();
        }
        /// <summary>
        /// Dispatches on the number of selected rows: one goes to EditSingleSelect, two or more to
        /// EditMultiSelect.
        /// </summary>
        private void EditItemsFromList() {
            // With no rows selected, the method returns before refocusing the list; an approach's
            // edit has closed this window, so there is no list left to focus.
            switch (objectList1.SelectedObjects.Count) {
            case 0:
                return;
            case 1:
                EditSingleSelect();
                break;
            default:
                EditMultiSelect();
                break;
            }
            if (!IsDisposed) {
                this.ActiveControl = objectList1;
            }
        }
    }
}
