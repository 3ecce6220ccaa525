/*
 * Fills the controls of a properties dialog from the scenery object being edited, with one loader
 * per object kind. A loader adds the tab page for its kind and shows or hides shared controls such
 * as heading, altitude, the location group and forceSkipCompile. It then casts the dialog's
 * sceneryObject field to the concrete type, copies its values into controls, and usually ends by
 * making that tab the active control. Several loaders also write to the object: the helipad type,
 * the edge light collection's parent and defaults, the ILS altitudes on a flat airport, and the
 * ILS child items, which are cleared. Displayed values depend on shared state in FSEnvironment,
 * DefinedUnits and G.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor {
    public partial class SYRITIACommonPropertiesDialog {
        #region Private Methods

        /// <summary>
        /// Load the generic building data to the appropriate fields
        /// </summary>
        private void LoadGenericBuilding( ) {
            // enable the tabs where generic building properties are found
            tabControl.TabPages.Add( genericBuildingProperties );
            // Generic buildings carry a heading, so the shared heading box and its label are shown
            // for them.
            heading.Visible = true;
            headingLabel.Visible = true;

            // forceSkipCompile is shown only while G.ProKeyActive is true; most loaders below
            // repeat this line.
            forceSkipCompile.Visible = G.ProKeyActive;

            // The cast throws InvalidCastException if the dialog was opened on an object that is
            // not a SceneryObject.
            Flightsim.Scenery.SceneryObject.SceneryObject g =
                (Flightsim.Scenery.SceneryObject.SceneryObject) this.sceneryObject;

            // set the image complexity
            genericBuildingImageComplexity.Validate( g.ImageComplexity.ToString( ),
                ImageComplexity.VeryHigh.ToString( ) );

            // LoadGenericBuildingData reads the first child item of sceneryObject, so the building
            // must already have its shape child when this runs.
            this.LoadGenericBuildingData( );

            // set the units on the dialog
            genericBuildingWidthUnits.Text = DefinedUnits.Dimension.ToString( );
            // Width and length get the same unit label, but LoadGenericBuildingData copies SizeX
            // and SizeZ without converting them to that unit.
            genericBuildingLengthUnits.Text = DefinedUnits.Dimension.ToString( );

            heading.Text = g.Heading.ToString( );

            // The image is cleared before any thumbnail is looked up, so a building with no
            // thumbnail file shows an empty picture.
            genericBuildingImage.Image = null;

            // Under FS9 these four checkboxes are not set from the object and keep whatever state
            // they already had.
            if ( FSEnvironment.TargetVersion != FSVersion.FS9 ) {
                this.gnbNoAutogenSuppressCheckBox.Checked = g.NoAutogenSuppress;
                this.gnbNoCrashDetectCheckBox.Checked = g.NoCrash;
                this.gnbNoFogCheckBox.Checked = g.NoFog;
                this.gnbNoShadowCheckBox.Checked = g.NoShadow;
            }

            // The database check decides three things together: whether the database name and
            // description are shown, and whether a thumbnail is looked for at all.
            if ( U.GnbInDatabase( g.ObjectID( ) ) ) {
                genericBuildingDatabaseName.Visible = true;
                genericBuildingDatabaseName.Text = g.DatabaseName;
                genericBuildingDescription.Visible = true;

                // look for any thumbnails
                string imagePath = string.Format( @"{0}\GenericBuildings\{{{1}}}.jpg",
                    FSEnvironment.VersionFolder,
                    g.ObjectID( ) );

                // The doubled braces in the format string produce literal braces, so the path is
                // the version folder, then GenericBuildings, then the object ID wrapped in braces
                // with a .jpg extension.
                if ( File.Exists( imagePath ) ) {
                    // The bitmap read from disk is disposed when the using block ends, so the
                    // control keeps only what U.CreateNewImage returns, not this bitmap object.
                    using ( Bitmap image = new Bitmap( imagePath ) ) {
                        genericBuildingImage.Image = U.CreateNewImage( image );
                    }
                }
            }
            else {
                // For a building not in the database the name is hidden and also emptied, and
                // genericBuildingGetImage is hidden; it is only touched in this branch.
                genericBuildingDatabaseName.Visible = false;
                genericBuildingDatabaseName.Text = string.Empty;
                genericBuildingDescription.Visible = false;
                genericBuildingGetImage.Visible = false;
            }

            // Focus goes to the generic building tab, which was added at the top of
            // LoadGenericBuilding.
            this.ActiveControl = genericBuildingProperties;
        }

        /// <summary>load the specific generic building data</summary>
        private void LoadGenericBuildingData( ) {
            // The first child decides the building kind. For a type not listed in the switch, the
            // type, width and length controls keep their previous contents.
            Flightsim.Scenery.SceneryObject.SceneryBase sceneryObject0 = this.sceneryObject.Items[ 0 ];
            switch (sceneryObject0.Type) {
                case SceneryObjectType.FlatRoofBuilding: {
                    var flatRoofBuilding = (FlatRoofBuilding) sceneryObject0;
                    // Flat roof and ridge roof sizes go through U.InRangeValue with a decimal
                    // cast, while the other kinds write the size as text directly.
                    U.InRangeValue( genericBuildingWidth, (decimal) flatRoofBuilding.SizeX );
                    U.InRangeValue( genericBuildingLength, (decimal) flatRoofBuilding.SizeZ );

                    genericBuildingType.Text = "Flat Roof Building";
                    break;
                }
                case SceneryObjectType.RidgeRoofBuilding: {
                    genericBuildingType.Text = "Ridge Roof Building";

                    var ridgeRoofBuilding = (RidgeRoofBuilding) sceneryObject0;
                    U.InRangeValue( genericBuildingWidth, (decimal) ridgeRoofBuilding.SizeX );
                    U.InRangeValue( genericBuildingLength, (decimal) ridgeRoofBuilding.SizeZ );
                    break;
                }
                case SceneryObjectType.MultiSidedBuilding: {
                    var multiSidedBuilding = (MultiSidedBuilding) sceneryObject0;
                    genericBuildingType.Text = "Multi Sided Building";

                    // ToString here uses the current culture, so the decimal separator shown
                    // follows the machine's settings.
                    genericBuildingWidth.Text = multiSidedBuilding.SizeX.ToString( );
                    genericBuildingLength.Text = multiSidedBuilding.SizeZ.ToString( );
                    break;
                }
                case SceneryObjectType.PeakedRoofBuilding: {
                    var peakedRoofBuilding = (PeakedRoofBuilding) sceneryObject0;
                    // The label text says "Peak Roof" although the enum value is
                    // PeakedRoofBuilding.
                    genericBuildingType.Text = "Peak Roof Building";

                    genericBuildingWidth.Text = peakedRoofBuilding.SizeX.ToString( );
                    genericBuildingLength.Text = peakedRoofBuilding.SizeZ.ToString( );
                    break;
                }
                case SceneryObjectType.PyramidalBuilding: {
                    var pyramidalBuilding = (PyramidalBuilding) sceneryObject0;
                    genericBuildingType.Text = "Pyramidal Building";

                    genericBuildingWidth.Text = pyramidalBuilding.SizeX.ToString( );
                    genericBuildingLength.Text = pyramidalBuilding.SizeZ.ToString( );
                    break;
                }
                case SceneryObjectType.SlantRoofBuilding: {
                    var slantRoofBuilding = (SlantRoofBuilding) sceneryObject0;
                    genericBuildingType.Text = "Slant Roof Building";

                    genericBuildingWidth.Text = slantRoofBuilding.SizeX.ToString( );
                    genericBuildingLength.Text = slantRoofBuilding.SizeZ.ToString( );
                    break;
                }
            }
        }

        /// <summary>Load the display with apron settings</summary>
        private void LoadApron( ) {
            // Aprons have no single position, so the location group is hidden.
            locationGroup.Visible = false;
            tabControl.TabPages.Add( apronProperties );

            forceSkipCompile.Visible = G.ProKeyActive;

            ( (Control) apronAltitude ).Visible = false;
            ( (TextBoxBase) apronAltitude ).ReadOnly = false;
            // The altitude, flatten and surface query controls start hidden and appear only in the
            // sloped-airport branch below.
            apronAltitudeLabel.Visible = false;
            apronFlatten.Visible = false;
            apronFlattenLabel.Visible = false;
            apronSurfaceQuery.Visible = false;
            apronSurfaceQueryLabel.Visible = false;

            Flightsim.Scenery.SceneryObject.AirportRecord.Apron apron =
                (Flightsim.Scenery.SceneryObject.AirportRecord.Apron) sceneryObject;

            // The surface is chosen by its enum name, so the combo's items must be strings that
            // match the enum names exactly.
            apronSurface.SelectedItem = apron.Surface.ToString( );
            apronDrawDetail.Checked = apron.DrawDetail;
            apronDrawSurface.Checked = apron.DrawSurface;
            // The vertex count shown is the number of child items of the apron.
            apronVertexCount.Text = apron.Items.Count.ToString( );

            // Altitude, flatten and surface query apply only when the current airport is sloped;
            // on a flat airport they stay hidden and keep their old values.
            if ( FSEnvironment.AirportIsSloped ) {
                ( (Control) apronAltitude ).Visible = true;
                ( (TextBoxBase) apronAltitude ).ReadOnly = false;
                apronAltitudeLabel.Visible = true;
                apronFlatten.Visible = true;
                apronFlattenLabel.Visible = true;
                apronSurfaceQuery.Visible = true;
                apronSurfaceQueryLabel.Visible = true;

                // The lists are rebuilt from the enum names on every load and preselected at index
                // 0 before Validate is given the stored value.
                apronFlatten.Items.Clear( );
                apronFlatten.Items.AddRange( Enum.GetNames( typeof( PathFlattenType ) ) );
                apronFlatten.SelectedIndex = 0;

                apronSurfaceQuery.Items.Clear( );
                apronSurfaceQuery.Items.AddRange( Enum.GetNames( typeof( PathSurfaceQueryType ) ) );
                apronSurfaceQuery.SelectedIndex = 0;

                // Each Validate call receives the apron's stored value and the name of the enum's
                // default value.
                apronFlatten.Validate( apron.Flatten.ToString( ), default( PathFlattenType ).ToString( ) );
                apronSurfaceQuery.Validate( apron.SurfaceQuery.ToString( ),
                    default( PathSurfaceQueryType ).ToString( ) );

                ( (Control) apronAltitude ).Text = apron.Altitude.ToString( "#####0.000" );
                // The label shows "Alt [", the text of DefinedUnits.Altitude, then "]".
                apronAltitudeLabel.Text = string.Format( "Alt [{0}]", DefinedUnits.Altitude );
            }

            // Focus goes to the apron tab.
            ActiveControl = apronProperties;
        }

        /// <summary>Show the passed items necessary for a marker</summary>
        private void LoadMarker( ) {
            // Markers show the shared altitude and heading boxes and enable both for editing.
            tabControl.TabPages.Add( markerProperties );
            altitudeLabel.Visible = true;
            ( (Control) altitude ).Visible = true;
            heading.Visible = true;
            headingLabel.Visible = true;
            heading.Enabled = true;
            ( (Control) altitude ).Enabled = true;

            forceSkipCompile.Visible = G.ProKeyActive;

            Flightsim.Scenery.SceneryObject.Marker m = (Flightsim.Scenery.SceneryObject.Marker) sceneryObject;
            markerIdent.Text = m.Ident;
            // The marker type is chosen by enum name, the same way as the surface combos.
            markerType.SelectedItem = m.MarkerType.ToString( );
            ( (Control) altitude ).Text = m.Altitude.ToString( "######.000" );
            heading.Text = m.Heading.ToString( );

            // Focus goes to the marker tab.
            ActiveControl = markerProperties;
        }

        /// <summary>enable Airport Information</summary>
        private void LoadAirport( ) {
            // Airports get two tabs, one for the airport itself and one for fuel services.
            tabControl.TabPages.Add( airportProperties );
            tabControl.TabPages.Add( servicesProperties );
            altitudeLabel.Visible = true;
            ( (Control) altitude ).Visible = true;

            // The project name and folder come from the current project settings, not from the
            // airport object.
            projectName.Text = G.CurrentProjectSettings.ProjectName;
            projectFolder.Text = G.CurrentProjectSettings.ProjectFolder;

            // display the passed data items
            Flightsim.Scenery.SceneryObject.Airport a = (Flightsim.Scenery.SceneryObject.Airport) sceneryObject;
            // A stock airport makes ident, country, state, city and name read-only, but they are
            // still filled in.
            bool isStock = a.AirportIsStock;
            ( (Control) altitude ).Text = a.Altitude.ToString( "######.000" );
            ( (Control) aptICAO ).Text = a.ICAO;
            ( (TextBoxBase) aptICAO ).ReadOnly = isStock;
            aptCountry.Text = a.Country;
            aptCountry.ReadOnly = isStock;
            aptState.Text = a.State;
            aptState.ReadOnly = isStock;
            aptCity.Text = a.City;
            aptCity.ReadOnly = isStock;
            aptName.Text = a.AirportName;
            aptName.ReadOnly = isStock;

            // Assigning NumericUpDown.Value throws ArgumentOutOfRangeException if the airport's
            // value lies outside the control's Minimum or Maximum.
            aptMagVar.Value = (decimal) a.MagVar;
            aptTrafficScalar.Value = (decimal) a.TrafficScalar;
            airportTestRadius.Value = (decimal) a.AirportTestRadius;
            airportTestRadiusUnits.Text = DefinedUnits.Dimension.ToString( );

            airportRegionID.Text = a.RegionID;

            // The stock checkbox is disabled, so it only displays the flag and cannot change it.
            airportIsStock.Enabled = false;
            airportIsStock.Checked = a.AirportIsStock;

            // The sloped button appears only when the target version is MSFS.
            setSlopedButton.Visible = FSEnvironment.TargetVersion == FSVersion.MSFS;

            // The airport's parent is cast to SceneryFile and throws if it is anything else; only
            // its RevisedAltitude flag is read.
            SceneryFile sceneryFile = (SceneryFile) a.Parent;
            airportRevisedAltitude.Visible = sceneryFile.RevisedAltitude;

            // The loop has no break, so with several Services children the last one's values stay
            // on screen; with none, the fuel combos keep their previous selections.
            foreach ( SceneryBase s in a.Items ) {
                if ( s.Type != SceneryObjectType.Services )
                    continue;
                Services services = (Services) s;

                av073.SelectedItem = services.AV073.ToString( );
                av087.SelectedItem = services.AV087.ToString( );
                av100.SelectedItem = services.AV100.ToString( );
                av130.SelectedItem = services.AV130.ToString( );
                av145.SelectedItem = services.AV145.ToString( );
                mogas.SelectedItem = services.MOGAS.ToString( );
                jet.SelectedItem = services.JET.ToString( );
                jeta.SelectedItem = services.JETA.ToString( );
                jeta1.SelectedItem = services.JETA1.ToString( );
                jetap.SelectedItem = services.JETAP.ToString( );
                jetb.SelectedItem = services.JETB.ToString( );
                jet4.SelectedItem = services.JET4.ToString( );
                jet5.SelectedItem = services.JET5.ToString( );
            }

            // Version numbers come from FSEnvironment.SceneryFile, not from the sceneryFile
            // variable taken from the airport's parent above.
            majorVersion.Value = FSEnvironment.SceneryFile.MajorVersion;
            minorVersion.Value = FSEnvironment.SceneryFile.MinorVersion;

            // Focus goes to the airport tab.
            ActiveControl = airportProperties;
        }

        /// <summary>enable Apron Edge Light details</summary>
        private void LoadApronEdgeLights( ) {
            // If the light is not already under an ApronLightCollection, it is attached to one of
            // the current airport. The loop has no break, so the last matching collection becomes
            // the parent.
            if ( this.sceneryObject.Parent.Type != SceneryObjectType.ApronLightCollection ) {
                bool found = false;
                foreach ( Flightsim.Scenery.SceneryObject.SceneryBase s in FSEnvironment.CurrentAirport.Items ) {
                    if ( s.Type != SceneryObjectType.ApronLightCollection )
                        continue;
                    found = true;
                    this.sceneryObject.Parent = s;
                }

                // With no collection found, a new ApronEdgeLightCollection is created that points
                // to the current airport. Nothing here adds it to the airport's Items.
                if ( !found ) {
                    Flightsim.Scenery.SceneryObject.AirportRecord.ApronEdgeLightCollection list =
                        new Flightsim.Scenery.SceneryObject.AirportRecord.ApronEdgeLightCollection {
                            Parent = FSEnvironment.CurrentAirport
                        };
                    this.sceneryObject.Parent = list;
                }
            }

            // Edge lights have no position or comment fields of their own; their settings belong
            // to the parent collection.
            locationGroup.Visible = false;
            comment.Visible = false;
            tabControl.TabPages.Add( edgeLightProperties );

            forceSkipCompile.Visible = G.ProKeyActive;

            // get the settings from the parent object
            ApronEdgeLightCollection lightCollection = (ApronEdgeLightCollection) this.sceneryObject.Parent;

            // A brightness of zero is treated as unset and replaced with 1 on the collection
            // itself, so the change persists beyond this dialog.
            if ( lightCollection.Brightness == 0 ) {
                lightCollection.Brightness = 1;
            }

            // The range is fixed per unit. In meters it is 3.1 to 61, since the decimal built with
            // scale 1 is 31 divided by 10. In feet it is 10 to 200.
            if ( DefinedUnits.Dimension == DimensionUnits.Meters ) {
                apronEdgeLightsSeparation.Maximum = new decimal( 61 );
                apronEdgeLightsSeparation.Minimum = new decimal( 31, 0, 0, false, 1 );
            }
            else {
                apronEdgeLightsSeparation.Maximum = new decimal( 200 );
                apronEdgeLightsSeparation.Minimum = new decimal( 10 );
            }

            // A separation of zero is treated as unset and defaults to 60.96 on the collection,
            // which means the stored separation is in meters.
            if ( lightCollection.Separation == 0 ) {
                lightCollection.Separation = 60.96f;
            }

            // For feet the factor is 328084 at scale 5, that is 3.28084. The default 60.96 becomes
            // 200.0000064, which the clamp below lowers to the 200 maximum.
            decimal v = (decimal) lightCollection.Separation;
            if ( DefinedUnits.Dimension == DimensionUnits.Feet ) {
                v *= new decimal( 328084, 0, 0, false, 5 );
            }

            // Clamping to the control's range keeps the Value assignment below from throwing on a
            // stored value that falls outside it.
            if ( v < apronEdgeLightsSeparation.Minimum ) {
                v = apronEdgeLightsSeparation.Minimum;
            }

            if ( v > apronEdgeLightsSeparation.Maximum ) {
                v = apronEdgeLightsSeparation.Maximum;
            }

            apronEdgeLightsSeparation.Value = v;
            apronEdgeLightsSeparationUnits.Text = DefinedUnits.Dimension.ToString( );

            // Brightness is not clamped, so a stored value outside the control's range makes this
            // assignment throw.
            apronEdgeLightsBrightness.Value = (decimal) lightCollection.Brightness;

            // The color swatch shows the collection's light color as its background.
            apronEdgeLightsColor.BackColor = lightCollection.LightsColor;

            ActiveControl = edgeLightProperties;
        }

        /// <summary>Load the display with fence settings</summary>
        private void LoadFence( ) {
            // Fences are defined by vertices, so the location group is hidden.
            locationGroup.Visible = false;
            tabControl.TabPages.Add( fenceProperties );

            forceSkipCompile.Visible = G.ProKeyActive;

            Flightsim.Scenery.SceneryObject.AirportRecord.Fence f = (Flightsim.Scenery.SceneryObject.AirportRecord.Fence) sceneryObject;
            // Only FenceBlast is treated as a blast fence; every other type goes to the boundary
            // branch.
            if ( f.Type == SceneryObjectType.FenceBlast ) {
                fenceTypeBlast.Checked = true;
                fenceTypeBoundary.Visible = false;
                boundaryFenceName.Visible = false;
                boundaryFenceGuid.Visible = false;

                fenceTypeBlast.Visible = true;
                blastFenceName.Visible = true;
                blastFenceGuid.Visible = true;

                blastFenceGuid.Text = f.Profile.ToString( );

                // The selection starts at -1 and moves to the item whose Guid string matches the
                // profile. With no break the last match wins, and new Guid throws FormatException
                // if an item's string is not a valid GUID.
                int count = blastFenceName.Items.Count;
                blastFenceName.SelectedIndex = -1;
                for ( int i = 0; i < count; i++ ) {
                    SYRITIAObjectDataSpec s = (SYRITIAObjectDataSpec) blastFenceName.Items[ i ];
                    Guid g = new Guid( s.Guid );
                    if ( g == f.Profile ) {
                        blastFenceName.SelectedIndex = i;
                    }
                }
            }
            else {
                // The boundary branch mirrors the blast branch with the boundary controls.
                fenceTypeBoundary.Checked = true;
                fenceTypeBoundary.Visible = true;
                boundaryFenceName.Visible = true;
                boundaryFenceGuid.Visible = true;

                fenceTypeBlast.Visible = false;
                blastFenceName.Visible = false;
                blastFenceGuid.Visible = false;

                boundaryFenceGuid.Text = f.Profile.ToString( );

                // The same GUID search runs here over the boundary list.
                int count = boundaryFenceName.Items.Count;
                boundaryFenceName.SelectedIndex = -1;
                for ( int i = 0; i < count; i++ ) {
                    SYRITIAObjectDataSpec s = (SYRITIAObjectDataSpec) boundaryFenceName.Items[ i ];
                    Guid g = new Guid( s.Guid );
                    if ( g == f.Profile ) {
                        boundaryFenceName.SelectedIndex = i;
                    }
                }

                // The vertex count is shown only for boundary fences and is formatted with the
                // invariant culture.
                fenceVertexCount.Text = f.Items.Count.ToString( CultureInfo.InvariantCulture );
            }

            // Focus goes to the fence tab.
            ActiveControl = fenceProperties;
        }

        /// <summary>Enable helipad controls</summary>
        private void LoadHelipad( ) {
            // Helipads show the shared heading and altitude boxes.
            tabControl.TabPages.Add( helipadProperties );
            heading.Visible = true;
            headingLabel.Visible = true;
            ( (Control) altitude ).Visible = true;
            altitudeLabel.Visible = true;

            // Width and length are labeled in DefinedUnits.Dimension.
            helipadWidthUnits.Text = DefinedUnits.Dimension.ToString( );
            helipadLengthUnits.Text = DefinedUnits.Dimension.ToString( );

            // forceSkipCompile follows G.ProKeyActive, as in the other loaders.
            forceSkipCompile.Visible = G.ProKeyActive;

            Flightsim.Scenery.SceneryObject.AirportRecord.Helipad helipad =
                (Flightsim.Scenery.SceneryObject.AirportRecord.Helipad) sceneryObject;

            ( (Control) altitude ).Text = helipad.Altitude.ToString( );
            // Heading is copied with plain ToString.
            heading.Text = helipad.Heading.ToString( );
            helipadSurface.SelectedItem = helipad.Surface.ToString( );

            // An Unknown helipad type is written back to the object as Normal before it is
            // displayed.
            if ( helipad.HelipadType == HelipadType.Unknown )
                helipad.HelipadType = HelipadType.Normal;
            helipadType.SelectedItem = helipad.HelipadType.ToString( );
            helipadWidth.Text = helipad.Width.ToString( );
            helipadLength.Text = helipad.Length.ToString( );
            helipadClosed.Checked = helipad.Closed;
            helipadTransparent.Checked = helipad.Transparent;

            // On a sloped airport the altitude becomes editable and is rewritten with three
            // decimal places; otherwise the plain ToString text set above remains.
            if ( FSEnvironment.AirportIsSloped ) {
                ( (Control) altitude ).Visible = true;
                ( (TextBoxBase) altitude ).ReadOnly = false;
                altitudeLabel.Visible = true;

                ( (Control) altitude ).Text = helipad.Altitude.ToString( "#####0.000" );
            }

            // Focus goes to the helipad tab.
            ActiveControl = helipadProperties;
        }

        /// <summary>enable ILS control</summary>
        private void LoadIls( ) {
            // These controls are reset before the orphan check, so an orphan ILS still leaves them
            // hidden and editable.
            ilsIsStock.Visible = false;
            ilsIdent.ReadOnly = false;
            ( (Control) glideSlopeAltitude ).Visible = false;
            glideSlopeAltitudeLabel.Visible = false;
            ( (Control) dmeAltitude ).Visible = false;
            dmeAltitudeLabel.Visible = false;

            Flightsim.Scenery.SceneryObject.Vor vor = (Flightsim.Scenery.SceneryObject.Vor) sceneryObject;
            // An orphan ILS returns here: no tab is added, focus is not moved, and the child items
            // are not cleared.
            if ( vor.IlsIsOrphan )
                return;

            tabControl.TabPages.Add( ilsProperties );

            heading.Visible = true;
            headingLabel.Visible = true;

            forceSkipCompile.Visible = G.ProKeyActive;

            // A stock-locked ILS keeps its ident read-only and shows the stock notice.
            if ( vor.LockStatus == LockStatus.StockLocked ) {
                ilsIdent.ReadOnly = true;
                ilsIsStock.Visible = true;
            }

            ( (Control) altitude ).Visible = true;
            altitudeLabel.Visible = true;

            // On a flat airport the ILS altitude is overwritten on the object with the airport's
            // altitude before it is displayed.
            if ( FSEnvironment.AirportIsSloped ) {
                ( (Control) altitude ).Enabled = true;
                ( (TextBoxBase) altitude ).ReadOnly = false;
            }
            else {
                vor.Altitude = FSEnvironment.CurrentAirport.Altitude;
            }

            // display the passed data items for the VOR
            heading.Text = vor.Heading.ToString( );

            ( (Control) altitude ).Text = vor.Altitude.ToString( );
            ilsAirportIdent.Text = vor.AirportID;
            ilsRunwayNumber.Text = Common.NthField( vor.VorName, " ", 999 );

            ilsIdent.Text = vor.Ident;

            // A null name leaves the category and name controls untouched. "CAT II " is 7
            // characters and "CAT III " is 8. For example, "CAT III ILS 27" fails the first test
            // because its eighth character is I, not a space, so it selects index 2 and leaves
            // "ILS 27".
            string name = vor.VorName;
            if ( name != null ) {
                if ( name.StartsWith( "CAT II " ) ) {
                    ilsCatList.SelectedIndex = 1;

                    string localName = name.Substring( 7 );
                    ilsName.Text = localName;
                }
                else if ( name.StartsWith( "CAT III " ) ) {
                    ilsCatList.SelectedIndex = 2;

                    string localName = name.Substring( 8 );
                    ilsName.Text = localName;
                }
                else {
                    ilsCatList.SelectedIndex = 0;
                    ilsName.Text = name;
                }
            }

            // The airport is taken as the VOR's grandparent; the cast throws if that object is not
            // an Airport.
            Flightsim.Scenery.SceneryObject.Airport airport =
                (Flightsim.Scenery.SceneryObject.Airport) vor.Parent.Parent;
            ilsMagVar.Text = airport.MagVar.ToString( "##0.00" );

            // The frequency list is rebuilt on each load. The stored frequency is then set as text
            // with two decimals, so 110.3 shows as "110.30".
            List<string> frequencies = U.GenerateIlsFrequencies( );
            ilsFrequency.Items.Clear( );
            foreach ( string s in frequencies ) {
                ilsFrequency.Items.Add( s );
            }

            ilsFrequency.Text = vor.Frequency.ToString( "000.00" );
            ilsHasBackCourse.Checked = vor.Backcourse;

            ilsRange.Text = vor.Range.ToString( "##0.0" );
            ilsBeamWidth.Text = vor.Width.ToString( "#0.0" );
            // The altitude label keeps only the first character of the unit name, giving text like
            // "Alt [" plus one letter plus "]".
            string alt = "Alt [" + DefinedUnits.Altitude.ToString( ).Substring( 0, 1 ) + "]";

            // hasGlideSlopeOnLoad records whether a glideslope existed when the dialog opened.
            if ( vor.GlideslopePresent ) {
                ilsHasGlideslope.Checked = true;
                ilsGlideSlopeGroup.Enabled = true;
                ilsGlideSlopeLatitude.Text = vor.Glideslope.Latitude;
                ilsGlideSlopeLongitude.Text = vor.Glideslope.Longitude;
                ilsGlideSlopeAngle.Text = vor.Glideslope.Pitch.ToString( );

                hasGlideSlopeOnLoad = true;

                ( (Control) glideSlopeAltitude ).Visible = true;
                glideSlopeAltitudeLabel.Visible = true;
                glideSlopeAltitudeLabel.Text = alt;

                if ( FSEnvironment.AirportIsSloped ) {
                    ( (Control) glideSlopeAltitude ).Text = vor.Glideslope.Altitude.ToString( );
                    ( (TextBoxBase) glideSlopeAltitude ).ReadOnly = false;
                }
                else {
                    // On a flat airport the glideslope altitude is forced to the airport's
                    // altitude on the object and shown read-only.
                    vor.Glideslope.Altitude = FSEnvironment.CurrentAirport.Altitude;
                    ( (TextBoxBase) glideSlopeAltitude ).ReadOnly = true;
                    ( (Control) glideSlopeAltitude ).Text = vor.Glideslope.Altitude.ToString( );
                }
            }
            else {
                ilsHasGlideslope.Checked = false;
                ilsGlideSlopeGroup.Enabled = false;
                ilsGlideSlopeLatitude.Text = string.Empty;
                ilsGlideSlopeLongitude.Text = string.Empty;
                ilsGlideSlopeAngle.Text = string.Empty;

                hasGlideSlopeOnLoad = false;
            }

            // The DME block follows the glideslope logic, with hasDmeOnLoad recording its state at
            // load.
            if ( vor.DmePresent ) {
                ilsHasDME.Checked = true;
                ilsDmeGroup.Enabled = true;

                ilsDmeLatitude.Text = vor.Dme.Latitude;
                ilsDmeLongitude.Text = vor.Dme.Longitude;

                hasDmeOnLoad = true;

                ( (Control) dmeAltitude ).Visible = true;
                dmeAltitudeLabel.Visible = true;
                dmeAltitudeLabel.Text = alt;

                if ( FSEnvironment.AirportIsSloped ) {
                    ( (Control) dmeAltitude ).Text = vor.Dme.Altitude.ToString( );
                    ( (TextBoxBase) dmeAltitude ).ReadOnly = false;
                }
                else {
                    // On a flat airport the DME altitude is forced to the airport's altitude and
                    // shown read-only.
                    vor.Dme.Altitude = FSEnvironment.CurrentAirport.Altitude;
                    ( (TextBoxBase) dmeAltitude ).ReadOnly = true;
                    ( (Control) dmeAltitude ).Text = vor.Dme.Altitude.ToString( );
                }
            }
            else {
                ilsHasDME.Checked = false;
                ilsDmeGroup.Enabled = false;
                ilsDmeLatitude.Text = string.Empty;
                ilsDmeLongitude.Text = string.Empty;

                hasDmeOnLoad = false;
            }

            ActiveControl = ilsProperties;

            // The VOR's child items are cleared after all values are read, on every non-orphan
            // load. Any code that needs those children must read them before this line.
            vor.Items.Clear( );
        }

        /// <summary>enable jetway details</summary>
        private void LoadJetway( ) {
            // Jetways show the shared heading box.
            tabControl.TabPages.Add( jetwayProperties );
            heading.Visible = true;
            headingLabel.Visible = true;

            forceSkipCompile.Visible = G.ProKeyActive;

            Flightsim.Scenery.SceneryObject.AirportRecord.Jetway jetway =
                (Flightsim.Scenery.SceneryObject.AirportRecord.Jetway) sceneryObject;

            // Gate name and parking number are shown with ToString.
            jetwayGateName.Text = jetway.GateName.ToString( );
            jetwayGateNumber.Text = jetway.ParkingNumber.ToString( );
            heading.Text = jetway.Heading.ToString( );
            jetwayGUID.Text = jetway.GUID.ToString( );
            // Image complexity is chosen by enum name.
            jetwayImageComplexity.SelectedItem = jetway.ImageComplexity.ToString( );
            jetwayScale.Text = jetway.Scale.ToString( );

            // Focus goes to the jetway tab.
            ActiveControl = jetwayProperties;
        }
        #endregion
    }
}
