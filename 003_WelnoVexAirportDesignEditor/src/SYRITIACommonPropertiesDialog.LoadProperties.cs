/*
 * Fills the common properties dialog with the values of the selected scenery item before the user
 * edits it. A public LoadProperties call records whether the item is new and runs Loader. Loader
 * reads the first selected shape and its scenery object, resets the dialog and fills the shared
 * location, lock, skip-compile and comment controls. It then switches on the shape type to a
 * per-type loader. Each loader shown here adds its own tab page, shows or hides the shared
 * position controls, copies model values into the controls and sets the active control. Some
 * loaders also write defaults back into the model, such as shape-poly type, tag and altitude or an
 * empty taxiway name, so opening the dialog can by itself change the data.
 */
namespace WelnoVex.AirportDesignEditor {
    using System.Linq;
    using WelnoVex.Flightsim.Scenery.SceneryObject;
    using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
    using WelnoVex.Flightsim.Enumerations;
    using WelnoVex.Flightsim.Helpers;
    using WelnoVex.AirportDesignEditor.Helpers;
    using WelnoVex.AirportDesignEditor.Interfaces;
    using WelnoVex.AirportDesignEditor.ObjectProperties;
    using WelnoVex.AirportDesignEditor.Shapes;

    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Linq;
    using System.Windows.Forms;


    using WelnoVex.Flightsim.Common;
    using WelnoVex.Flightsim.Scenery.SceneryElement;
    using WelnoVex.Flightsim.Scenery.SceneryObject;

    using TracerX;

    using Control = System.Windows.Forms.Control;

    public partial class SYRITIACommonPropertiesDialog : Form {
        /// <summary>
        /// Loads an effect. If the global effects list is empty, it logs, warns and returns before
        /// the tab page is added, so none of the effect controls are shown.
        /// </summary>
        private void LoadEffect() {
            if (G.EffectsList.Count == 0) {
                logger.Info("User Opening Effect with no Effects List");
                MessageBox.Show("SYRITIA cannot find the list of Effects.  It will not open this for edit.  Please Ensure that you have set the path to your Flight Sim Correctly.", "Opening Effect Properties", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            this.tabControl.TabPages.Add(this.effectProperties);
            SYRITIAEffect ae = (SYRITIAEffect)this.currentObject;
            SceneryObject s = (SceneryObject)this.sceneryObject;
            // Starts from a blank Effect so the code below has an object even when the scenery
            // object holds no effect item. When several effect items are present, the last one
            // found wins.
            Effect ef = new Effect();
            foreach (SceneryBase sceneryBase in s.Items) {
                if (sceneryBase.Type == SceneryObjectType.Effect) ef = (Effect)sceneryBase;
            }
            // Appends the extension case-insensitively: "smoke" becomes "smoke.fx", while
            // "Fire.FX" is left unchanged.
            if (!ef.EffectName.ToLower().EndsWith(".fx")) ef.EffectName = ef.EffectName + ".fx";

            // If the effect is not in the known list, its name is appended to the global list
            // before loadEffectFixedData runs and before the name is selected below.
            if (!ae.EffectInList) G.EffectsList.Add(ef.EffectName);

            this.loadEffectFixedData();

            this.altitude.Visible = true;
            this.altitude.ReadOnly = false;
            this.altitudeLabel.Visible = true;
            this.heading.Visible = true;
            this.headingLabel.Visible = true;
            // The skip-compile box appears only when the pro key is active; Loader hides it by
            // default.
            this.forceSkipCompile.Visible = G.ProKeyActive;

            // The four suppression and flag checkboxes are filled only for targets other than FS9;
            // for FS9 they keep their prior state.
            if (FSEnvironment.TargetVersion != FSVersion.FS9) {
                this.effectNoAutogenSuppressCheckBox.Checked = s.NoAutogenSuppress;
                this.effectNoCrashDetectCheckBox.Checked = s.NoCrash;
                this.effectNoFogCheckBox.Checked = s.NoFog;
                this.effectNoShadowCheckBox.Checked = s.NoShadow;
            }
            this.effectImageComplexity.SelectedItem = s.ImageComplexity.ToString();

            // An empty effect name is not selected as an item; instead it is handed to Validate
            // with index 0 and an empty string.
            if (ef.EffectName == "")
                this.effectType.Validate(0, string.Empty);
			else
                this.effectType.SelectedItem = ef.EffectName;
            
            this.effectParms.Text = ef.EffectParameters;
            this.effectAGL.Checked = s.IsAGL;
            this.altitude.Text = s.Altitude.ToString();
            this.heading.Text = s.Heading.ToString();
            this.effectBank.Text = s.Bank.ToString();
            this.effectPitch.Text = s.Pitch.ToString();

            this.ActiveControl = this.effectProperties;
        }

        /// <summary>
        /// Loads a beacon. Unlike the effect and windsock loaders, it hides the heading field,
        /// though the heading text is still filled from the scenery object.
        /// </summary>
        private void LoadBeacon() {
            this.tabControl.TabPages.Add(this.beaconProperties);
            this.altitude.Visible = true;
            this.altitude.ReadOnly = false;
            this.altitudeLabel.Visible = true;
            this.heading.Visible = false;
            this.headingLabel.Visible = false;
            this.forceSkipCompile.Visible = G.ProKeyActive;
            SceneryObject s = (SceneryObject)this.sceneryObject;
            // A blank Beacon covers scenery objects with no beacon item, and the last beacon item
            // found wins.
            Beacon b = new Beacon();
            foreach (SceneryBase sceneryBase in s.Items) {
                if (sceneryBase.Type == SceneryObjectType.Beacon) b = (Beacon)sceneryBase;
            }
            if (FSEnvironment.TargetVersion != FSVersion.FS9) {
                this.beaconNoAutogenSuppressCheckBox.Checked = s.NoAutogenSuppress;
                this.beaconNoCrashDetectCheckBox.Checked = s.NoCrash;
                this.beaconNoFogCheckBox.Checked = s.NoFog;
                this.beaconNoShadowCheckBox.Checked = s.NoShadow;
            }
            this.beaconImageComplexity.SelectedItem = s.ImageComplexity.ToString();
            // Beacon and base types are chosen by their enum names as text, so a combo entry must
            // match that name to be selected.
            this.beaconType.SelectedItem = b.Beacon_Type.ToString();
            this.beaconBaseType.SelectedItem = b.BeaconBase_Type.ToString();
            this.beaconAGL.Checked = s.IsAGL;
            this.altitude.Text = s.Altitude.ToString();
            this.heading.Text = s.Heading.ToString();
            this.beaconBank.Text = s.Bank.ToString();
            this.beaconPitch.Text = s.Pitch.ToString();
            this.ActiveControl = this.beaconProperties;
        }

        /// <summary>
        /// Loads a windsock: shared position fields, flags and the pole and sock settings of the
        /// last windsock item found, or of a blank one.
        /// </summary>
        private void LoadWindsock() {
            this.tabControl.TabPages.Add(this.windsockProperties);
            this.altitude.Visible = true;
            this.altitude.ReadOnly = false;
            this.altitudeLabel.Visible = true;
            this.heading.Visible = true;
            this.headingLabel.Visible = true;
            this.forceSkipCompile.Visible = G.ProKeyActive;
            SceneryObject s = (SceneryObject)this.sceneryObject;
            Windsock w = new Windsock();
            foreach (SceneryBase sceneryBase in s.Items) {
                if (sceneryBase.Type == SceneryObjectType.Windsock) w = (Windsock)sceneryBase;
            }
            this.windsockImageComplexity.SelectedItem = s.ImageComplexity.ToString();
            this.windsockIsAgl.Checked = s.IsAGL;
            this.altitude.Text = s.Altitude.ToString();
            this.heading.Text = s.Heading.ToString();
            this.windsockBank.Text = s.Bank.ToString();
            this.windsockPitch.Text = s.Pitch.ToString();

            // Null colours are normalised to empty strings on the windsock item itself. An empty
            // colour then shows the default pick: "LightGray" for the pole and "Orange" for the
            // sock.
            if (w.PoleColor == null) w.PoleColor = string.Empty;
            if (w.SockColor == null) w.SockColor = string.Empty;

            this.windsockPoleColorPicker.SelectedText = w.PoleColor == string.Empty ? "LightGray" : w.PoleColor;
            this.windsockSockColorPicker.SelectedText = w.SockColor == string.Empty ? "Orange" : w.SockColor;

            // The unit labels follow the editor-wide dimension setting; pole height and sock
            // length are shown as stored, with no conversion here.
            if (DefinedUnits.Dimension == DimensionUnits.Feet) {
                this.poleUnits.Text = "feet";
                this.sockUnits.Text = "feet";
            } else {
                this.poleUnits.Text = "meters";
                this.sockUnits.Text = "meters";
            }
            this.windsockPoleHeight.Text = w.PoleHeight.ToString();
            this.windsockSockLength.Text = w.SockLength.ToString();
            this.windsockLighted.Checked = w.Lighted;
            if (FSEnvironment.TargetVersion != FSVersion.FS9) {
                this.windsockNoAutogenSuppressCheckBox.Checked = s.NoAutogenSuppress;
                this.windsockNoCrashDetectCheckBox.Checked = s.NoCrash;
                this.windsockNoFogCheckBox.Checked = s.NoFog;
                this.windsockNoShadowCheckBox.Checked = s.NoShadow;
            }

            this.ActiveControl = this.windsockProperties;
        }

        /// <summary>
        /// Loads a shape vector. It hides latitude, longitude and the position editor, so only the
        /// type and tag are edited on its tab.
        /// </summary>
        private void LoadShapeVector() {
            this.tabControl.TabPages.Add(this.shapeVectorProperties);
            this.latitude.Visible = false;
            this.latitudeLabel.Visible = false;
            this.longitude.Visible = false;
            this.longitudeLabel.Visible = false;
            this.editPosition.Visible = false;

            ShapeVector sh = (ShapeVector)this.sceneryObject;
            // Freeway traffic gets a notice and both combos reset to their first entry. On this
            // path the tag list is not rebuilt and the active control is not set.
            if (sh.Type == "FreewayTraffic") {
                MessageBox.Show("This object is Freeway Traffic.  Unfortunately SYRITIA does not support this.  It will compile but FS will not display it.  You can change the type of you wish or alternatively delete it", "Freeway Traffic", MessageBoxButtons.OK, MessageBoxIcon.Information);
                this.shapeVectorType.SelectedIndex = 0;
                this.shapeVectorTag.SelectedIndex = 0;
            } else {
                // New objects start at the first type and existing ones select their stored type.
                // Only then is getValidShapeVectorTags called, so the tag is chosen from the combo
                // as it stands after that call.
                if (this.newObject)
                    this.shapeVectorType.SelectedIndex = 0;
                else
                    this.shapeVectorType.SelectedItem = sh.Type;
                this.getValidShapeVectorTags();
                if (this.newObject)
                    this.shapeVectorTag.SelectedIndex = 0;
                else
                    this.shapeVectorTag.SelectedItem = sh.TagName;
                this.ActiveControl = this.shapeVectorProperties;
            }
        }

        /// <summary>
        /// Chooses the FS9 or the FSX shape-poly tab by target version; every target other than FS9
        /// uses the FSX loader.
        /// </summary>
        private void LoadShapePoly() {
            if (FSEnvironment.TargetVersion == FSVersion.FS9)
                this.LoadFs9ShapePoly();
            else
                this.LoadFsxShapePoly();
        }

        private void LoadFs9ShapePoly() {
            this.tabControl.TabPages.Add(this.fs9ShapePolyProperties);
            this.latitude.Visible = false;
            this.latitudeLabel.Visible = false;
            this.longitude.Visible = false;
            this.longitudeLabel.Visible = false;
            this.editPosition.Visible = false;
            
            this.altitude.ReadOnly = false;
            this.altitude.Visible = true;
            this.altitudeLabel.Visible = true;

            ShapePoly sh = (ShapePoly)this.sceneryObject;
            // A new FS9 shape poly gets its defaults written directly to the model: the current
            // airport's altitude, type "Airport Background" and tag "Flatten". Existing polys keep
            // their values.
            if (this.newObject) {
                sh.Altitude = FSEnvironment.CurrentAirport.Altitude;
                sh.Type = "Airport Background";
                sh.TagName = "Flatten";
            }
            this.altitude.Text = sh.Altitude.ToString();
            this.ActiveControl = this.fs9ShapePolyProperties;
        }


        /// <summary>
        /// Loads an FSX shape poly with type, tag, altitude and the individual-points option.
        /// </summary>
        private void LoadFsxShapePoly() {
            this.tabControl.TabPages.Add(this.fsxShapePolyProperties);
            this.latitude.Visible = false;
            this.latitudeLabel.Visible = false;
            this.longitude.Visible = false;
            this.longitudeLabel.Visible = false;
            this.editPosition.Visible = false;

            this.altitude.ReadOnly = false;
            this.altitude.Visible = true;
            this.altitudeLabel.Visible = true;
            this.editIndividualPoints.Visible = true;
            ShapePoly sh = (ShapePoly)this.sceneryObject;
            if (this.newObject) {
                // For a new poly, the combos start at their first entry and the individual-points
                // box is cleared.
                this.shapePolyType.SelectedIndex = 0;
                this.shapePolyTag.SelectedIndex = 0;
                // A new FSX shape poly takes its altitude from SYRITIAEnvironment, while the Fs9 path
                // uses FSEnvironment.CurrentAirport.
                sh.Altitude = SYRITIAEnvironment.AirportAltitude;
                this.editIndividualPoints.Checked = false;
            } else {
                // A stored "Not Set" type is replaced in the model with "Airport Background"
                // before selection, so merely opening the dialog changes the object.
                if (sh.Type == "Not Set") sh.Type = "Airport Background";
                this.shapePolyType.SelectedItem = sh.Type;
                this.editIndividualPoints.Checked = sh.EditIndividualPoints;
            }
            // The tag list is rebuilt after the type is selected, and the tag is then selected
            // again. For new objects, this applies index 0 to the refreshed list.
            this.getValidShapePolyTags();
            if (this.newObject)
                this.shapePolyTag.SelectedIndex = 0;
            else {
                // A stored "Not Set" tag is likewise replaced in the model, with "Exclude
                // AutoGen".
                if (sh.TagName == "Not Set") sh.TagName = "Exclude AutoGen";
                this.shapePolyTag.SelectedItem = sh.TagName;
            }
            this.altitude.Text = sh.Altitude.ToString();
            // Altitude is read-only when the model says points are edited individually. This reads
            // the model flag, not the checkbox set above.
            this.altitude.ReadOnly = sh.EditIndividualPoints;
            this.ActiveControl = this.fsxShapePolyProperties;
        }

        /// <summary>
        /// Entry point for a single shape. It replaces the whole selection with this item so that
        /// Loader's FirstSelected is the item, checks caps lock and loads. It always returns true
        /// and, unlike the other overload, does not set the loading flag.
        /// </summary>
        public bool LoadProperties(SYRITIAShapeBase item, bool pNewObject) {
            G.Selection.Items.Clear();
            G.Selection.Add(item);
            this.newObject = pNewObject;
            this.CheckForCapsLock();
            this.Loader();
            return true;
        }

        /// <summary>
        /// Loads from the existing selection and hides both copy-to-first buttons. The loading flag
        /// stays raised for the whole of Loader and is lowered only after it returns; the method
        /// always returns true.
        /// </summary>
        public bool LoadProperties(bool pNewObject) {
            this.loading = true;
            this.setParkingPropertiesToFirst.Visible = false;
            this.setPathPropertiesToFirst.Visible = false;
            this.newObject = pNewObject;
            this.Loader();
            this.loading = false;
            return true;
        }

        /// <summary>
        /// Sets up the controls shared by all shape types, then dispatches to one loader per shape
        /// type. A shape type with no case gets only this shared setup.
        /// </summary>
        private void Loader() {
            this.cancelButton.Enabled = true;
            this.saveButton.Enabled = true;
            this.multipleSelection.Visible = false;
            this.comment.Visible = true;
            this.commentsLabel.Visible = true;
            this.forceSkipCompile.Visible = false;
            this.currentObject = G.Selection.FirstSelected; // this.currentObject is the Item
            this.shapeType = this.currentObject.ShapeType;
            this.editPosition.Enabled = true;
            this.sceneryObject = this.currentObject.SceneryObject; // and this.curreentObject.SceneryObject is the scenery object
            // Generic buildings, helper shapes, safe move areas and approaches show heading to six
            // decimals and every other type to one, e.g. 45.123456 versus 45.1.
            if (this.sceneryObject.Type == SceneryObjectType.GenericBuilding
                || this.sceneryObject.Type == SceneryObjectType.HelperShape
                || this.sceneryObject.Type == SceneryObjectType.SafeMoveArea
                || this.sceneryObject.Type == SceneryObjectType.Approach)
                this.heading.DecimalPlaces = 6;
            else
                this.heading.DecimalPlaces = 1;

            // resetAll runs before the location and type-specific values are written, so each
            // loader starts from the reset state rather than from what the previous object left.
            this.resetAll();
            this.setLocationProperties(this.sceneryObject);
            this.userLock.Checked = this.sceneryObject.LockStatus == LockStatus.Locked;
            // The lock box is ticked only for Locked and can be changed only for Locked or
            // Unlocked; any other lock status leaves it disabled.
            this.userLock.Enabled = this.sceneryObject.LockStatus == LockStatus.Unlocked || this.sceneryObject.LockStatus == LockStatus.Locked;
            this.forceSkipCompile.Checked = this.sceneryObject.ForceSkipCompile;
            this.comment.Text = this.sceneryObject.Comment;
            switch (this.shapeType) {
                case Enumerations.ShapeType.Guide:
                    this.LoadGuide();
                    break;
                case Enumerations.ShapeType.Image:
                    this.LoadImage();
                    break;
                case Enumerations.ShapeType.Apron:
                    this.LoadApron();
                    break;
                case Enumerations.ShapeType.Airport:
                    this.LoadAirport();
                    break;
                case Enumerations.ShapeType.EdgeLights:
                    this.LoadApronEdgeLights();
                    break;
                case Enumerations.ShapeType.Fence:
                    this.LoadFence();
                    break;
                case Enumerations.ShapeType.Helipad:
                    this.LoadHelipad();
                    break;
                case Enumerations.ShapeType.Ils:
                    this.LoadIls();
                    break;
                case Enumerations.ShapeType.Jetway:
                    this.LoadJetway();
                    break;
                case Enumerations.ShapeType.Ndb:
                    this.LoadNdb();
                    break;
                case Enumerations.ShapeType.Parking:
                    this.LoadParking();
                    break;
                case Enumerations.ShapeType.Runway:
                    this.LoadRunway();
                    break;
                case Enumerations.ShapeType.Start:
                    this.LoadStart();
                    break;
                case Enumerations.ShapeType.Taxipath:
                    this.LoadTaxipath();
                    break;
                case Enumerations.ShapeType.TaxiPoint:
                    this.LoadTaxiPoint();
                    break;
                case Enumerations.ShapeType.Taxisign:
                    this.LoadTaxisign();
                    break;
                case Enumerations.ShapeType.Tower:
                    this.LoadTower();
                    break;
                case Enumerations.ShapeType.Vor:
                    this.LoadVor();
                    break;
                case Enumerations.ShapeType.Tacan:
                    this.LoadTacan();
                    break;
                case Enumerations.ShapeType.ExclusionRectangle:
                    LoadExclusionRectangle();
                    break;
                case Enumerations.ShapeType.FuelTrigger:
                    LoadFuelTrigger();
                    break;
                case Enumerations.ShapeType.Windsock:
                    this.LoadWindsock();
                    break;
                case Enumerations.ShapeType.Beacon:
                    this.LoadBeacon();
                    break;
                case Enumerations.ShapeType.Effect:
                    this.LoadEffect();
                    break;
                case Enumerations.ShapeType.LibraryObject:
                    this.LoadLibraryObject();
                    break;
                case Enumerations.ShapeType.Marker:
                    this.LoadMarker();
                    break;
                case Enumerations.ShapeType.ShapePoly:
                    this.LoadShapePoly();
                    break;
                case Enumerations.ShapeType.ShapeVector:
                    this.LoadShapeVector();
                    break;
                case Enumerations.ShapeType.PositionMarker:
                    this.LoadPositionMarker();
                    break;
                case Enumerations.ShapeType.Waypoint:
                    this.LoadWaypoint();
                    break;
                case Enumerations.ShapeType.GenericBuilding:
                    this.LoadGenericBuilding();
                    break;
                case Enumerations.ShapeType.Vertex:
                    this.LoadVertex();
                    break;
            }
        }


        /// <summary>
        /// Loads taxi paths. It builds the option lists that single and multiple selection share,
        /// then branches on the selection.
        /// </summary>
        private void LoadTaxipath() {
            this.locationGroup.Visible = false;
            this.tabControl.TabPages.Add(this.linkProperties);
            this.setPathPropertiesToFirst.Visible = false;
            this.taxipathFlatten.Visible = false;
            this.taxipathFlattenLabel.Visible = false;
            this.taxipathSurfaceQuery.Visible = false;
            this.taxipathSurfaceQueryLabel.Visible = false;
            this.taxipathType.Items.Clear();
            // The type combo is refilled from the enum names on every load, then NONE is dropped
            // and, for FS9 targets, VEHICLE too.
            this.taxipathType.Items.AddRange(Enum.GetNames(typeof(TaxiPathType)));
            this.taxipathType.Items.Remove("NONE");   //  Shouldn't be allowed
            if (FSEnvironment.TargetVersion == FSVersion.FS9) this.taxipathType.Items.Remove("VEHICLE");

            // Draw detail and draw surface are made visible only for FSX-based targets.
            if (FSEnvironment.FsxBased) {
                this.taxipathDrawDetail.Visible = true;
                this.taxipathDrawSurface.Visible = true;
            }
            // Flatten and surface-query selectors are shown only for sloped airports; each is
            // refilled from its enum names and starts on the first name.
            if (FSEnvironment.AirportIsSloped) {
                this.taxipathFlatten.Visible = true;
                this.taxipathFlattenLabel.Visible = true;
                this.taxipathSurfaceQuery.Visible = true;
                this.taxipathSurfaceLabel.Visible = true;
                this.taxipathSurfaceQueryLabel.Visible = true;
                this.taxipathFlatten.Items.Clear();
                this.taxipathFlatten.Items.AddRange(Enum.GetNames(typeof(PathFlattenType)));
                this.taxipathFlatten.SelectedIndex = 0;
                this.taxipathSurfaceQuery.Items.Clear();
                this.taxipathSurfaceQuery.Items.AddRange(Enum.GetNames(typeof(PathSurfaceQueryType)));
                this.taxipathSurfaceQuery.SelectedIndex = 0;
            }
            // The width unit label shows the dimension enum's name as text.
            this.linkWidthUnits.Text = DefinedUnits.Dimension.ToString();
            this.taxipathRightEdgeLine.Items.Remove("SOLID_DASHED"); // can't set those
            this.taxipathLeftEdgeLine.Items.Remove("SOLID_DASHED"); // can't set those
            // The taxiway name list is rebuilt from every taxi name collection of the current
            // airport, in the airport's item order.
            this.taxiNameList.Clear();
            foreach (SceneryBase sb in FSEnvironment.CurrentAirport.Items) {
                if (sb.Type != SceneryObjectType.TaxiNameCollection) continue;  // if it is a taxiway name set the list
                // An empty collection gets one TaxiwayName with an empty name, added to the
                // airport data itself and not just to the dialog, so the list holds an entry for
                // every collection.
                if (sb.Items.Count == 0) {
                    TaxiwayName t = new TaxiwayName { Name = string.Empty, Parent = sb };
                    sb.Items.Add(t); // add an empty one
                }
                foreach (TaxiwayName tnl in sb.Items)
                    this.taxiNameList.Add(tnl);
            }
            // Multiple and single selection use separate loaders that share the lists built above.
            if (G.Selection.MultipleSelected)
                this.LoadTaxipathMultiSelected();
            else
                this.LoadTaxipathSingleSelected();
            this.ActiveControl = this.linkProperties;
        }
        /// <summary>
        /// Fills the link tab from one taxiway path and stores its colour state and loaded path
        /// type in dialog fields.
        /// </summary>
        private void LoadTaxipathSingleSelected() {
            this.multipleSelection.Visible = false;
            this.setPathPropertiesToFirst.Visible = false;
            this.taxipathType.Visible = true;
            this.taxipathTypeLabel.Visible = true;
            this.taxipathSurfaceLabel.Visible = true;
            this.taxipathRunwayID.Visible = true;
            this.taxipathRunwayIDLabel.Visible = true;
            this.linkDirection.Visible = false;
            this.linkReverseDirection.Visible = false;
            TaxiwayPath tp = (TaxiwayPath)this.sceneryObject;
            SYRITIATaxipath ta = (SYRITIATaxipath)this.currentObject;

            this.LoadTaxipathPropertyOptions(tp, false);
            this.SetLinkColorDisplayBoxAccess(tp.PathType);
            // Only runway paths load runway IDs. If none are found, the path's own stored ID is
            // added so the combo can still show it.
            if (tp.PathType == TaxiPathType.Runway) {
                this.LoadTaxipathRunwayIDs(ta);
                if (this.taxipathRunwayID.Items.Count == 0)
                    this.taxipathRunwayID.Items.Add(tp.RunwayID);
                this.taxipathRunwayID.Text = tp.RunwayID;
            }
            this.taxipathType.Validate(tp.PathType.ToString(), TaxiPathType.Taxi.ToString());
            // A non-runway path with no name index (-1) is set to index 0 in the model before the
            // name selector is filled.
            if (tp.PathType != TaxiPathType.Runway && tp.TaxiNameIndex == -1)
                tp.TaxiNameIndex = 0;
            SYRITIACommonPropertiesDialogHelper.SetTaxinameSelector(this.taxipathDesignator, tp);
            this.taxipathSurface.Validate(tp.Surface.ToString(), RunwaySurface.Unknown.ToString());
            this.taxipathWidth.Text = tp.Width.ToString();
            this.taxipathLeftEdgeLine.Validate(tp.LeftEdge.ToString(), TaxiPathLine.None.ToString());
            this.taxipathLeftEdgeLights.Checked = tp.LeftEdgeLighted;
            this.taxipathCenterLine.Checked = tp.CenterLine;
            this.taxipathCenterLights.Checked = tp.CenterLineLighted;
            this.taxipathRightEdgeLine.Validate(tp.RightEdge.ToString(), TaxiPathLine.None.ToString());
            this.taxipathRightEdgeLights.Checked = tp.RightEdgeLighted;
            this.taxipathDrawSurface.Checked = tp.DrawSurface;
            this.taxipathDrawDetail.Checked = tp.DrawDetail;
            // Flatten and surface query are read only for sloped airports, matching the controls
            // made visible in LoadTaxipath.
            if (FSEnvironment.AirportIsSloped) {
                this.taxipathFlatten.Validate(tp.Flatten.ToString(), PathFlattenType.Flatten.ToString());
                this.taxipathSurfaceQuery.Validate(tp.SurfaceQuery.ToString(), PathSurfaceQueryType.Strict.ToString());
            }
            this.linkDisplayColor.BackColor = tp.DrawColor;
            // Records whether the stored colour is the default for this path type, together with
            // the type as loaded.
            this.taxilinkColorIsDefault = this.LinkColorIsDefault(tp.PathType, tp.DrawColor);
            this.loadedPathType = tp.PathType;
        }

        /// <summary>
        /// Builds the runway ID choices from the single runway, if any, that U.PathOnRunway returns
        /// for this path; a null result leaves the combo empty. Each ID is the primary runway ID
        /// prefixed with "R", so primary "09" gives "R09". The combo is then cleared and refilled
        /// with the sorted list.
        /// </summary>
        private void LoadTaxipathRunwayIDs(SYRITIATaxipath syritiaTaxipath) {
            List<Runway> runways = new[] { U.PathOnRunway(FSEnvironment.CurrentAirport, syritiaTaxipath) }.Where(r => r != null).ToList();
            List<string> reciprocalRunwayIDs = new List<string>();

            foreach (var runway in runways) {
                reciprocalRunwayIDs.Add("R" + runway.PrimaryRunwayID);
            }

            reciprocalRunwayIDs.Sort();

            this.taxipathRunwayID.Items.Clear();
            this.taxipathRunwayID.Items.AddRange(reciprocalRunwayIDs.ToArray());
        }
        
}
}
