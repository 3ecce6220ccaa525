/*
 * Builds the Lister's object list for the chosen list type. DisplayList clears the list, works out
 * whether multi-edit is allowed, and then does one of two things. For most types it passes Build a
 * tree search and a set of columns. Parking, navaids and the other special types go to their own
 * Process methods instead. The row count is written last in every case. Find walks the scenery
 * tree lazily. Build hides the buttons, adds the columns, restores the saved layout and turns each
 * record into a view through Views. Each case must show its own buttons after Build, because Build
 * hides them all first.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using BrightIdeasSoftware;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor.Listers {
    /// <summary>The list builders: each fills the list from the project's records of its type.</summary>
    public partial class Lister {
        /// <summary>Shows a list type: picks it in the selector, which builds it, or rebuilds it when it is shown already.</summary>
        public void LoadList(ListType listType) {
            // The selector holds the description text, so list types are matched by this string
            // and not by enum value.
            var text = listType.GetDescription();
            // When the selector already shows this type, picking it again would be no change, so
            // the list is rebuilt directly instead.
            if (listTypeSelector.Text == text) {
                DisplayList(listType);
            } else {
                listTypeSelector.SelectedItem = text;
            }
        }

        private void DisplayList(ListType listType) {
            // Runs first, and the case below then adds its columns and buttons on top of it.
            SetupObjectList();
            objectList1.SmallImageList = null;
            Text = listType.GetDescription();
            // Only the five types named here turn multi-edit off; Runways gives false, Aprons
            // gives true.
            multiEditAllowed = listType != ListType.Comms && listType != ListType.Models && listType != ListType.Runways &&
                               listType != ListType.Approaches && listType != ListType.TaxiDesignators;
            // Airport-level lists search only under the current airport, while lists such as
            // exclusions, helpers and waypoints search the whole scenery file. Either may be null,
            // and Find then yields nothing.
            var airport = FSEnvironment.CurrentAirport;
            SceneryBase file = FSEnvironment.SceneryFile;
            switch (listType) {
            case ListType.Aprons:
                // The buttons are set after Build, because Build calls HideControls first and
                // would hide them again.
                Build(Find(airport, SceneryObjectType.Apron), Col("Surface", "Surface"), Col("Draw Surface", "DrawSurface"), Col("Draw Detail", "DrawDetail"));
                setDefaultDrawFlags.Visible = true;
                setDefaultDrawFlags.Enabled = true;
                setDefaultDrawFlags.Text = "Set Draw Flags";
                break;
            case ListType.Approaches:
                Build(Find(airport, SceneryObjectType.Approach), Col("Type", "ApproachType"), Col("Rwy #", "RunwayNumber"),
                      Col("Rwy Des", "RunwayDesignator"), Col("Suffix", "Suffix"), Col("Fix Ident", "FixIdent"));
                break;
            case ListType.Comms:
                // The format pads the frequency, so 121.5 shows as "121.500".
                Build(Find(airport, SceneryObjectType.Com), Col("Type", "ComType"), Col("Name", "ComName"), Col("Frequency", "Frequency", "{0:000.000}"));
                add.Visible = true;
                break;
            case ListType.Exclusions:
                Build(Find(file, SceneryObjectType.ExclusionRectangle), Col("Name", "Name"));
                break;
            case ListType.GpObjects:
                ProcessCustomGroundObjects();
                break;
            case ListType.Helpers:
                Build(Find(file, SceneryObjectType.HelperShape), Col("Name", "Name"));
                break;
            case ListType.HiddenObjects:
                // Find with no types yields every record in the file; only those in the file's
                // hidden list are kept.
                Build(Find(file).Where(item => FSEnvironment.SceneryFile.HiddenList.Contains(item)), Col("Type", "Type"), Col("Name", "Name"));
                break;
            case ListType.Images:
                Build(Find(file, SceneryObjectType.Image), Col("Name", "Name"), Col("Visible", "Visible"));
                imageVisible.Visible = true;
                add.Visible = true;
                add.Text = "Send to Back";
                break;
            case ListType.Jetways:
                ProcessJetwayList();
                break;
            case ListType.Models:
                // An empty Build sets up the columns and saved layout only; GetCurrentModelList
                // then fills the rows.
                Build(new SceneryBase[0], Col("Name", "Name"), Col("Guid", "Guid", null, 250), Col("Version", "ModelVersion"), Col("File", "SourceFile", null, CommentWidth));
                GetCurrentModelList();
                add.Visible = true;
                break;
            case ListType.Navaids:
                ProcessNavaidList();
                break;
            case ListType.NearbyAirports:
                // The current airport is dropped from its own nearby list. Edit and delete are
                // hidden again after Build has shown them.
                Build(Find(file, SceneryObjectType.Airport).Where(item => item != airport), Col("ICAO", "ICAO"), Col("Name", "AirportName", null, CommentWidth), Col("City", "City"));
                edit.Visible = false;
                delete.Visible = false;
                break;
            case ListType.Parking:
                ProcessParkingList();
                break;
            case ListType.Runways:
                Build(Find(airport, SceneryObjectType.Runway), Col("Runway", "RunwayName"), Col("Heading", "Heading", "{0:000.0}"), Col("Length", "Length", "{0:0}"),
                      Col("Width", "Width", "{0:0}"), Col("Surface", "RunwaySurface"), Col("Crosswind", "CrossWind"));
                add.Visible = true;
                add.Text = "Add Crosswind";
                break;
            case ListType.SceneryObjects:
                // Records whose parent is a LibraryObject record are dropped, and a record with no
                // parent is kept, because null differs from LibraryObject.
                Build(Find(file, SceneryObjectType.LibraryObject, SceneryObjectType.GenericBuilding, SceneryObjectType.Effect, SceneryObjectType.Windsock)
                          .Where(item => item.Parent?.Type != SceneryObjectType.LibraryObject),
                      Col("Type", "Type"), Col("Name", "Name", null, CommentWidth));
                break;
            case ListType.Starts:
                ProcessStartList();
                break;
            case ListType.TaxiDesignators:
                Build(Find(airport, SceneryObjectType.TaxiwayName), Col("Index", "Index"), Col("Name", "TaxiName"));
                edit.Visible = false;
                add.Visible = true;
                break;
            case ListType.TaxiLinks:
                Build(Find(airport, SceneryObjectType.TaxiwayPath), Col("Type", "PathType"), Col("Start", "PathStart"), Col("End", "PathEnd"),
                      Col("Name Index", "TaxiNameIndex"), Col("Width", "Width", "{0:0.0}"), Col("Surface", "Surface"));
                setDefaultDrawFlags.Visible = true;
                setDefaultDrawFlags.Enabled = true;
                setDefaultDrawFlags.Text = "Set Draw Flags";
                break;
            case ListType.TaxiPoints:
                Build(Find(airport, SceneryObjectType.TaxiwayPoint), Col("Index", "Index"), Col("Type", "PointType"), Col("Orientation", "Orientation"));
                // The parking-order button is reused here, relabelled as a re-index command.
                setOriginalParkingOrder.Visible = true;
                setOriginalParkingOrder.Text = "Re-Index";
                break;
            case ListType.TaxiSigns:
                Build(Find(airport, SceneryObjectType.TaxiwaySign), Col("Label", "Label", null, CommentWidth), Col("Size", "Size"),
                      Col("Justification", "Justification"), Col("Heading", "Heading", "{0:000.0}"));
                taxiSignImage.Visible = true;
                break;
            case ListType.TerrainPolygons:
                ProcessShapePolyList();
                break;
            case ListType.Waypoints:
                Build(Find(file, SceneryObjectType.Waypoint), Col("Ident", "WaypointIdent"), Col("Region", "Region"), Col("Type", "WaypointType"));
                break;
            default:
                // An unhandled type builds nothing and only hides the buttons.
                HideControls();
                break;
            }
            // Read after every case, including the lists that the Process methods fill.
            listCount.Text = string.Format("{0}", objectList1.Items.Count);
        }

        /// <summary>The records of the given types anywhere under root, in file order; all records when no type is given.</summary>
        private static IEnumerable<SceneryBase> Find(SceneryBase root, params SceneryObjectType[] types) {
            // A null root yields an empty sequence, so a missing airport or file gives an empty
            // list.
            if (root == null) yield break;
            foreach (var item in root.Items) {
                // The search is pre-order: a match comes before its descendants, and a record that
                // does not match still has its children searched.
                if (types.Length == 0 || types.Contains(item.Type)) yield return item;
                // Recursion goes as deep as the tree; each level adds one nested iterator.
                foreach (var child in Find(item, types)) yield return child;
            }
        }

        /// <summary>
        /// The width defaults to 100. A null format leaves the value's default text. A format such
        /// as {0:0.0} shows 12.345 as "12.3".
        /// </summary>
        private static OLVColumn Col(string name, string aspect, string format = null, int width = 100) {
            var column = ListersHelper.NewOlvColumn(name, aspect, width, HorizontalAlignment.Left, true);
            column.AspectToStringFormat = format;
            return column;
        }

        /// <summary>The common build: edit and delete shown, the columns, the saved layout, then one row a record.</summary>
        private void Build(IEnumerable<SceneryBase> items, params OLVColumn[] columns) {
            // Clears the buttons of the previous list type; only edit and delete come back here.
            HideControls();
            edit.Visible = true;
            delete.Visible = true;
            // The type's own columns go in before the common ones. RebuildColumns applies them,
            // and only then can the saved layout be restored onto existing columns.
            objectList1.AllColumns.AddRange(columns);
            AddAllCommonColumns();
            objectList1.RebuildColumns();
            LoadObjectListState();
            // The records are enumerated once, here, so a lazy Find query runs at this point.
            objectList1.SetObjects(Views(items));
        }

        private List<FSPropertiesView> Views(IEnumerable<SceneryBase> items) {
            var views = new List<FSPropertiesView>();
            foreach (var item in items) {
                // The "Lister" view must be generated before GetView reads it under the same key.
                item.GenerateView("Lister");
                var view = item.GetView("Lister");
                ProcessCommonFields(view, item);
                // Runs after ProcessCommonFields, so any Name it sets is the last value written to
                // the row.
                NameLibraryObject(view);
                views.Add(view);
            }
            return views;
        }

        /// <summary>A library object's placement has no name of its own: its row shows the name of the library object it holds.</summary>
        private static void NameLibraryObject(FSPropertiesView view) {
            // Only the first LibraryObject child counts; a record without one keeps its own Name.
            var libraryObject = view.SceneryObject.Items.OfType<LibraryObject>().FirstOrDefault();
            if (libraryObject != null) view["Name"] = libraryObject.Name;
        }

        /// <summary>Refills the Models list from the project's models.</summary>
        private void GetCurrentModelList() {
            // Replaces whatever rows are shown; the count is updated here too, because this can
            // run apart from DisplayList.
            objectList1.SetObjects(Views(U.GetModelList(FSEnvironment.CurrentAirport).Cast<SceneryBase>()));
            listCount.Text = string.Format("{0}", objectList1.Items.Count);
        }

        /// <summary>Lists the parking spots in their stored order; parkingList is the airport's own collection, which reorder rewrites.</summary>
        private void ProcessParkingList() {
            // Starts from a new empty collection, so an airport without parking gives an empty
            // list rather than null.
            parkingList = new TaxiParkingCollection();
            foreach (var item in FSEnvironment.CurrentAirport.Items)
                if (item.Type == SceneryObjectType.TaxiwayParkingCollection) parkingList = (TaxiParkingCollection) item;
            // Rows follow the collection's own order.
            Build(parkingList.Items, Col("Gate", "ParkingName"), Col("Number", "Number"), Col("Type", "ParkingType", null, 120),
                  Col("Radius", "Radius", "{0:0.0}"), Col("Heading", "Heading", "{0:000.0}"));
            setOriginalParkingOrder.Visible = true;
            setOriginalParkingOrder.Text = "Original Order";
            setRandomParkingOrder.Visible = true;
        }

        /// <summary>VORs, ILSs, NDBs, markers and TACANs of the project, with their distance from the airport.</summary>
        private void ProcessNavaidList() {
            // Repeats Build's steps by hand, because each navaid row comes from a type-specific
            // view builder rather than GenerateView.
            HideControls();
            edit.Visible = true;
            delete.Visible = true;
            objectList1.AllColumns.AddRange(new[] {
                Col("Type", "Type", null, 70), Col("Ident", "Ident", null, 60), Col("Name", "Name", null, 150), Col("Frequency", "Frequency"),
                Col("Airport", "AirportID", null, 60), Col("Distance nm", "Distance", null, 80) });
            AddAllCommonColumns();
            objectList1.RebuildColumns();
            LoadObjectListState();
            var views = new List<FSPropertiesView>();
            foreach (var item in Find(FSEnvironment.SceneryFile, SceneryObjectType.Vor, SceneryObjectType.Ils, SceneryObjectType.Ndb,
                                      SceneryObjectType.Marker, SceneryObjectType.Tacan)) {
                // Each navaid gets a fresh view, which the switch below fills according to the
                // record's type.
                var view = GetNavaidView();
                switch (item.Type) {
                case SceneryObjectType.Ils: GetIlsView(item, view); break;
                case SceneryObjectType.Ndb: GetNdbView(view, (Ndb) item); break;
                case SceneryObjectType.Marker: GetMarkerView(view, (Marker) item); break;
                case SceneryObjectType.Tacan: GetTacanView(view, (Tacan) item); break;
                // Find is limited to five types, so only VORs reach the default branch and the
                // cast holds.
                default: GetVorView(view, (Vor) item); break;
                }
                ProcessCommonFields(view, item);
                views.Add(view);
            }
            // The count is written afterwards by DisplayList.
            objectList1.SetObjects(views);
        }
    }
}
