/*
 * Fills the controls of a properties dialog from the scenery object being edited, with one loader
 * per object kind and four loaders that split a runway across its tabs. Each object loader adds
 * its own tab page, sets the visibility of the shared altitude, heading and forceSkipCompile
 * controls, and casts sceneryObject to the type it expects. It then copies fields into text boxes,
 * checkboxes and combos, and sets ActiveControl to the new tab. The loaders read the
 * sceneryObject, currentObject and runway fields, so those must already hold the matching object,
 * or the casts throw InvalidCastException. LoadRunwayGeneral also stores the airport's start
 * records for both runway ends in primaryRunwayStart and secondaryRunwayStart.
 */
namespace WelnoVex.AirportDesignEditor {
	using System;
	using System.Windows.Forms;
	//	
	using Ookii.Dialogs;

	//	The main datastore
	using WelnoVex.Flightsim;
	using WelnoVex.Flightsim.Common;
	using WelnoVex.Flightsim.Enumerations;
	using WelnoVex.Flightsim.Helpers;
	using WelnoVex.Flightsim.Types;
	using WelnoVex.Flightsim.Scenery;
	using WelnoVex.Flightsim.Scenery.SceneryObject;
	using WelnoVex.Flightsim.Scenery.SceneryElement;
	using WelnoVex.AirportDesignEditor.Helpers;
	using WelnoVex.AirportDesignEditor.Shapes;
	using WelnoVex.General.Exceptions;
	using SO = WelnoVex.Flightsim.Scenery.SceneryObject;
	using SE = WelnoVex.Flightsim.Scenery.SceneryElement;

	public partial class SYRITIACommonPropertiesDialog
	{

		//	Consolidated all the run way loading here
		/// <summary>
		/// Loads the data for general tab
		/// </summary>
		private void LoadRunwayGeneral()
		{
			// Enum values are shown by name through ToString, and SelectedItem is matched against
			// the list by equality. The combo items must therefore be the same strings the enum
			// produces, or the selection does not land on the stored value.
			runwayPrimaryNumber.SelectedItem		= runway.PrimaryRunwayNumber.ToString();
			runwayPrimaryDesignator.SelectedItem	= runway.PrimaryRunwayDesignator.ToString();
			// This runs after the primary number and designator are shown and before the secondary
			// designator. It is given the primary runway number as a plain int.
			getRunwayReciprocal( (int)runway.PrimaryRunwayNumber);
			
			runwaySecondaryDesignator.SelectedItem	= runway.SecondaryRunwayDesignator.ToString();

			runwaySurface.SelectedItem				= runway.RunwaySurface.ToString();
			runwaySurfaceTransparent.Checked		= runway.Transparent;

			runwayWidth.Text		= runway.Width.ToString();
			runwayLength.Text		= runway.Length.ToString();

			runwayPrimaryTakeoff.SelectedItem		= runway.PrimaryTakeoff.ToString();
			runwayPrimaryLanding.SelectedItem		= runway.PrimaryLanding.ToString();
			runwayPrimaryPattern.SelectedItem		= runway.PrimaryPattern.ToString();

			runwaySecondaryTakeoff.SelectedItem		= runway.SecondaryTakeoff.ToString();
			runwaySecondaryLanding.SelectedItem		= runway.SecondaryLanding.ToString();
			runwaySecondaryPattern.SelectedItem		= runway.SecondaryPattern.ToString();

			runwayPatternAltituce.Text				= runway.PatternAltitude.ToString();

			// Either closed variant of YesNo ticks the closed box for that end. For any other
			// value the box is not touched and keeps its current state, so it does not follow the
			// value back to unchecked.
			if( runway.PrimaryLanding == YesNo.YesClosed || runway.PrimaryLanding == YesNo.YesClosedMarked)
			{
				runwayPrimaryLandingClosed.Checked = true;
			}
			
			if( runway.PrimaryTakeoff == YesNo.YesClosed || runway.PrimaryTakeoff == YesNo.YesClosedMarked)
			{
				runwayPrimaryTakeoffClosed.Checked = true;
			}

			if( runway.SecondaryLanding == YesNo.YesClosed || runway.SecondaryLanding == YesNo.YesClosedMarked)
			{
				runwaySecondaryLandingClosed.Checked = true;
			}
			
			if( runway.SecondaryTakeoff == YesNo.YesClosed || runway.SecondaryTakeoff == YesNo.YesClosedMarked)
			{
				runwaySecondaryTakeOffClosed.Checked = true;
			}

			// Both start references are cleared before the scan. A runway end with no matching
			// start record therefore ends up null rather than keeping a start found for an earlier
			// runway.
			primaryRunwayStart = null;
			secondaryRunwayStart = null;
			// The runway's parent must be an Airport, or this cast throws. Every item in the
			// airport is checked, and only those of type Start are cast.
			Airport airport = (Airport)runway.Parent;
			foreach (SceneryBase s in airport.Items)
			{
				if (s.Type == SceneryObjectType.Start)
				{
					SO.AirportRecord.Start rwstart = (SO.AirportRecord.Start)s;
					// A start belongs to an end when both its number and its designator match that
					// end. If several starts match the same end, the last one in airport.Items
					// wins. The two checks are independent, so one start can fill both ends when
					// their number and designator are the same.
					if (rwstart.RunwayNumber == runway.PrimaryRunwayNumber && rwstart.RunwayDesignator == runway.PrimaryRunwayDesignator)
					{
						primaryRunwayStart = rwstart;
					}
					if (rwstart.RunwayNumber == runway.SecondaryRunwayNumber && rwstart.RunwayDesignator == runway.SecondaryRunwayDesignator)
					{
						secondaryRunwayStart = rwstart;
					}
				}
			}

		}

		/// <summary>
		/// Loads the primary runway for vasi data
		/// </summary>
		/// <param name="pRunway">The runway to bind</param>
		private void LoadPrimaryEnd(SO.AirportRecord.Runway pRunway)
		{
			// Overrun and offset threshold are shown by their Length only. No other field of those
			// extension objects is loaded here.
			runwayPrimaryOverrunLength.Text			= pRunway.PrimaryExtension.Length.ToString();
			runwayPrimaryOffsetThresholdLength.Text	= pRunway.PrimaryOffsetThreshold.Length.ToString();
			
			runwayPrimaryLeftVasiType.SelectedItem	= pRunway.PrimaryLeftVasi.VasiType.ToString();
			// The bias boxes show what BiasX2EdgeOffset and BiasZ2ThresholdOffset return for this
			// runway, not the raw BiasX and BiasZ. The Z call is told RunwayEnd.Primary
			// explicitly, so the same helper serves both ends.
			runwayPrimaryLeftVasiBiasX.Text			= U.BiasX2EdgeOffset(pRunway, pRunway.PrimaryLeftVasi.BiasX).ToString();
			runwayPrimaryLeftVasiBiasZ.Text			= U.BiasZ2ThresholdOffset(pRunway, RunwayEnd.Primary, pRunway.PrimaryLeftVasi.BiasZ).ToString();
			
			runwayPrimaryRightVasiBiasX.Text		= U.BiasX2EdgeOffset(pRunway, pRunway.PrimaryRightVasi.BiasX).ToString();
			runwayPrimaryRightVasiBiasZ.Text		= U.BiasZ2ThresholdOffset(pRunway, RunwayEnd.Primary, pRunway.PrimaryRightVasi.BiasZ).ToString();

			runwayPrimaryLeftVasiSpacing.Text		= pRunway.PrimaryLeftVasi.Spacing.ToString();
			runwayPrimaryLeftVasiPitch.Text			= pRunway.PrimaryLeftVasi.Pitch.ToString();

			runwayPrimaryRightVasiType.SelectedItem	= pRunway.PrimaryRightVasi.VasiType.ToString();
			runwayPrimaryRightVasiSpacing.Text		= pRunway.PrimaryRightVasi.Spacing.ToString();
			runwayPrimaryRightVasiPitch.Text		= pRunway.PrimaryRightVasi.Pitch.ToString();
		}

		/// <summary>
		/// Loads the secondary runway for vasi data
		/// </summary>
		/// <param name="pRunway">The runway to bind</param>
		private void LoadSecondaryEnd(SO.AirportRecord.Runway pRunway)
		{
			// This mirrors LoadPrimaryEnd field for field, reading the Secondary members and
			// passing RunwayEnd.Secondary to the threshold call. A change to one end's loading
			// normally needs the same change here.
			runwaySecondaryOverrunLength.Text		= pRunway.SecondaryExtension.Length.ToString();
			runwaySecondaryOffsetThresholdLength.Text= pRunway.SecondaryOffsetThreshold.Length.ToString();
			
			runwaySecondaryLeftVasiBiasX.Text		= U.BiasX2EdgeOffset(pRunway, pRunway.SecondaryLeftVasi.BiasX).ToString();
			runwaySecondaryLeftVasiBiasZ.Text		= U.BiasZ2ThresholdOffset(pRunway, RunwayEnd.Secondary, pRunway.SecondaryLeftVasi.BiasZ).ToString();

			runwaySecondaryRightVasiBiasX.Text		= U.BiasX2EdgeOffset(pRunway, pRunway.SecondaryRightVasi.BiasX).ToString();
			runwaySecondaryRightVasiBiasZ.Text		= U.BiasZ2ThresholdOffset(pRunway, RunwayEnd.Secondary, pRunway.SecondaryRightVasi.BiasZ).ToString();

			runwaySecondaryLeftVasiType.SelectedItem= pRunway.SecondaryLeftVasi.VasiType.ToString();
			runwaySecondaryLeftVasiSpacing.Text		= pRunway.SecondaryLeftVasi.Spacing.ToString();
			runwaySecondaryLeftVasiPitch.Text		= pRunway.SecondaryLeftVasi.Pitch.ToString();
			
			runwaySecondaryRightVasiType.SelectedItem= pRunway.SecondaryRightVasi.VasiType.ToString();
			runwaySecondaryRightVasiSpacing.Text	= pRunway.SecondaryRightVasi.Spacing.ToString();
			runwaySecondaryRightVasiPitch.Text		= pRunway.SecondaryRightVasi.Pitch.ToString();
		}

		/// <summary>
		/// Loads the runway lights for this runway
		/// </summary>
		/// <param name="pRunway">The runway to bind</param>
		private void LoadRunwayLights(SO.AirportRecord.Runway pRunway)
		{
			// Edge lights, center lights and the red-center flag come from the runway-wide
			// Lighting object. Approach lights below are read separately for each end.
			runwayEdgeLights.SelectedItem		= pRunway.Lighting.EdgeLights.ToString();
			runwayCenterLights.SelectedItem		= pRunway.Lighting.CenterLights.ToString();
			runwayCenterRedLights.Checked		= pRunway.Lighting.CenterRed;

			// Strobe count is written as text, while the light type goes through SelectedItem. The
			// type must exist as a combo entry, but the count box takes whatever number ToString
			// yields.
			runwayPrimaryApproachLightsType.SelectedItem= pRunway.PrimaryApproachLights.LightType.ToString();
			runwayPrimaryEndLights.Checked				= pRunway.PrimaryApproachLights.EndLights;
			runwayPrimaryREIL.Checked					= pRunway.PrimaryApproachLights.REIL;
			runwayPrimaryTouchdownLights.Checked		= pRunway.PrimaryApproachLights.Touchdown;
			runwayPrimaryStrobeCount.Text				= pRunway.PrimaryApproachLights.StrobeCount.ToString();

			runwaySecondaryApproachLightsType.SelectedItem	= pRunway.SecondaryApproachLights.LightType.ToString();
			runwaySecondaryEndLights.Checked				= pRunway.SecondaryApproachLights.EndLights;
			runwaySecondaryREIL.Checked						= pRunway.SecondaryApproachLights.REIL;
			runwaySecondaryTouchdownLights.Checked			= pRunway.SecondaryApproachLights.Touchdown;
			runwaySecondaryStrobeCount.Text					= pRunway.SecondaryApproachLights.StrobeCount.ToString();
		}

		/// <summary>
		/// Loads the runway markings for this runway
		/// </summary>
		/// <param name="pRunway">The runway to bind</param>
		private void LoadRunwayMarkings(SO.AirportRecord.Runway pRunway)
		{
			// Every marking flag is copied directly into its checkbox, so unlike the closed boxes
			// in LoadRunwayGeneral these follow the value both ways.
			runwayAlternateThreshold.Checked		= pRunway.Markings.AlternateThreshold;
			runwayAlternateTouchdown.Checked		= pRunway.Markings.AlternateTouchdown;
			runwayAlternateFixedDistance.Checked	= pRunway.Markings.AlternateFixedDistance;
			runwayAlternatePrecision.Checked		= pRunway.Markings.AlternatePrecision;
			runwayLeadingZeroIndent.Checked			= pRunway.Markings.LeadingZeroIdent;
			runwayNoThresholdEndArrows.Checked		= pRunway.Markings.NoThresholdEndArrows;
			runwayEdges.Checked						= pRunway.Markings.Edges;
			runwayThreshold.Checked					= pRunway.Markings.Threshold;
			runwayFixedDistance.Checked				= pRunway.Markings.FixedDistance;
			runwayTouchdown.Checked					= pRunway.Markings.Touchdown;
			runwayDashes.Checked					= pRunway.Markings.Dashes;
			runwayIdent.Checked						= pRunway.Markings.Ident;
			runwayPrecision.Checked					= pRunway.Markings.Precision;
			runwayEdgePavement.Checked				= pRunway.Markings.EdgePavement;
			runwaySingleEnd.Checked					= pRunway.Markings.SingleEnd;
			runwayPrimaryClosed.Checked				= pRunway.Markings.PrimaryClosed;
			runwaySecondaryClosed.Checked			= pRunway.Markings.SecondaryClosed;
			runwayPrimaryStol.Checked				= pRunway.Markings.PrimaryStol;
			runwaySecondaryStol.Checked				= pRunway.Markings.SecondaryStol;

			// Marking bias is shown for each end with default number formatting.
			runwayPrimaryMarkingBias.Text			= pRunway.PrimaryMarkingBias.ToString();
			runwaySecondaryMarkingBias.Text			= pRunway.SecondaryMarkingBias.ToString();

		}

		/// <summary>
		/// Loads the start properties
		/// </summary>
		private void LoadStart()
		{
			// The tab is added before the shared altitude and heading controls are shown. Those
			// controls sit outside the tab and are reused by several loaders.
			tabControl.TabPages.Add(startProperties);

			altitudeLabel.Visible = true;
			altitude.Visible = true;
			headingLabel.Visible = true;
			heading.Visible = true;
			
			forceSkipCompile.Visible = G.ProKeyActive;

			SO.AirportRecord.Start start = (SO.AirportRecord.Start)sceneryObject;
			
			// On a sloped airport the altitude box is made editable and keeps the start's own
			// altitude. Otherwise the start's Altitude is overwritten on the model object with the
			// current airport's altitude while loading, before the dialog is saved.
			if (FSEnvironment.AirportIsSloped)
			{
				altitude.Enabled = true;
				altitude.ReadOnly = false;
			}
			else
			{
				start.Altitude = FSEnvironment.CurrentAirport.Altitude;
			}			

			// This format gives at least one integer digit and exactly three decimals. For
			// example, 123.4567 shows as "123.457" and 5 shows as "5.000".
			altitude.Text		= start.Altitude.ToString("#####0.000");
			heading.Text		= start.Heading.ToString();

			startType.SelectedItem				= start.StartType.ToString();
			startRunwayNumber.SelectedItem		= start.RunwayNumber.ToString();
			startRunwayDesignator.SelectedItem	= start.RunwayDesignator.ToString();

			ActiveControl = startProperties;

		}

		/// <summary>
		/// Loads the image file and settings
		/// </summary>
		private void LoadImage()
		{
			// Only heading is made visible for images; altitude visibility is left as it was.
			tabControl.TabPages.Add(imageProperties);
			headingLabel.Visible = true;
			heading.Visible = true;

			BackGroundImage backGroundImage= (BackGroundImage)sceneryObject;

			heading.Text				= backGroundImage.Heading.ToString();
			imageFilename.Text			= backGroundImage.Filename;
			// Stored sizes are in metres. When the chosen unit is not Meters they are multiplied
			// by the metres-to-feet factor, so a 10 m width shows as about 32.81.
			if (DefinedUnits.Dimension == DimensionUnits.Meters)
			{
				imageHeight.Text			= backGroundImage.Height.ToString();
				imageWidth.Text				= backGroundImage.Width.ToString();
			}
			else
			{
				imageHeight.Text			= (backGroundImage.Height * 3.2808399200439453).ToString();
				imageWidth.Text				= (backGroundImage.Width * 3.2808399200439453).ToString();
			}
			// The ratio is read back from the controls' Value after their Text is set, so it uses
			// the displayed units. For example, a width of 300 and a height of 150 give 2. The
			// format shows up to five decimals, so 2 prints as "2.0".
			imageAspectRatio			= (double)imageWidth.Value/(double)imageHeight.Value;
			imageAspectRatioLabel.Text	= imageAspectRatio.ToString("###0.0####");
			imageWidthUnits.Text		= DefinedUnits.Dimension.ToString();
			imageHeightUnits.Text		= DefinedUnits.Dimension.ToString();

			U.InRangeValue(imageQuality, (decimal)backGroundImage.Quality);

			// The outer catch swallows any exception from loading the picture. The dialog still
			// opens with the aspect ratio computed above and no resized width or height.
			try
			{

				if (backGroundImage.Filename != string.Empty)
				{

					System.Drawing.Size size = new System.Drawing.Size(imagePicture.Width,imagePicture.Height);
					
					try
					{
						// Only OperationFailedException from this load-and-resample step gets the
						// placeholder image. Any other exception, such as one thrown by FromFile
						// for a missing file, reaches the outer catch and skips the zero-size fill
						// below.
						imagePicture.Image			= U.ResampleImage(System.Drawing.Image.FromFile(backGroundImage.Filename), size);
					}
					catch (OperationFailedException)
					{
						// Once the placeholder is set, the code below runs against it, so a zero
						// width or height is filled from the placeholder's dimensions.
						imagePicture.Image = G.BackgroundImageLoadFail;
					}

					//	If these guys are 0, recalc in width and height units so they start at the correct size so that aspect ratio stuff works.
					//	If we don't do this, then it defaults at 300, even though the properties panel shows 0. When the user tweaks the aspect 
					//	ratio thingo, it rips these values down to 180 which is totally wrong.
					if (backGroundImage.Width == 0.0)
					{
						// Width and height fall back to the pixel size of whatever image is now in
						// imagePicture. That image was built for the picture box's size, so the
						// values depend on the box as well as the file.
						imageWidth.Text = imagePicture.Image.Width.ToString();
					}

					if (backGroundImage.Height == 0.0)
					{
						imageHeight.Text = imagePicture.Image.Height.ToString();
					}

					// The ratio is computed again because the zero-size fallbacks above may have
					// changed either control.
					imageAspectRatio			= (double)imageWidth.Value/(double)imageHeight.Value;
					imageAspectRatioLabel.Text	= imageAspectRatio.ToString("###0.0####");

				
					SYRITIABackGroundImage shape = (SYRITIABackGroundImage)currentObject;

				}
			}
			catch
			{
				//	Do nothing, we just don't get our background image
			}
			ActiveControl = imageProperties;
		}

		/// <summary>
		/// Loads a sceneryObject object
		/// </summary>
		private void LoadTaxiPoint()
		{
            // The point's index is shown as read-only information next to its type and
            // orientation.
            tabControl.TabPages.Add(taxipointProperties);

			SO.AirportRecord.TaxiwayPoint point = (SO.AirportRecord.TaxiwayPoint)this.sceneryObject;

			taxipointIndex.Text			= point.Index.ToString();
			taxipointType.SelectedItem	= point.PointType.ToString();
			taxipointOrientation.SelectedItem = point.Orientation.ToString();

			// The list is cleared first so that reloading does not pile up entries. It then gets
			// one ShortName for each child shape of currentObject.
			taxipointPathList.Items.Clear();
			foreach (SYRITIAShapeBase path in currentObject.Items)
			{
				taxipointPathList.Items.Add(path.ShortName());
			}
			// Sorted is set after the items are added, which sorts the existing entries
			// alphabetically. The list order therefore does not match the order in
			// currentObject.Items.
			taxipointPathList.Sorted = true;

			// Altitude is shown and editable only on a sloped airport. Otherwise the altitude
			// controls keep whatever visibility they already had.
			if (FSEnvironment.AirportIsSloped)
			{
				altitude.Visible				= true;
				altitude.ReadOnly				= false;
				altitudeLabel.Visible			= true;
				altitude.Text					= point.Altitude.ToString("#####0.000");
			}

			ActiveControl = taxipointProperties;

		}

		/// <summary>
		/// Loads a sceneryObject object
		/// </summary>
		private void LoadWaypoint()
		{

			// Besides the waypoint fields, the shared comment box is filled from the object's
			// Comment.
			tabControl.TabPages.Add(waypointProperties);

			forceSkipCompile.Visible	= G.ProKeyActive;

			// The cast needs sceneryObject to be an SO.Waypoint.
			SO.Waypoint point = (SO.Waypoint)this.sceneryObject;

			waypointType.SelectedItem	= point.WaypointType.ToString();
			waypointIdent.Text			= point.WaypointIdent;
			waypointMagVar.Text			= point.MagVar.ToString();
			waypointRegion.Text			= point.Region;
			comment.Text				= sceneryObject.Comment;

			ActiveControl = waypointProperties;

		}

		/// <summary>
		/// Loads a sceneryObject object
		/// </summary>
		private void LoadTaxisign()
		{
			// All sloped-only controls are hidden first and shown again only when the airport is
			// sloped. The dialog therefore never shows them for a flat airport.
			tabControl.TabPages.Add(taxisignProperties);

			altitude.Visible				= false;
			heading.Visible					= true;
			headingLabel.Visible			= true;

			forceSkipCompile.Visible		= G.ProKeyActive;

			slopedProperties.Visible		= false;
			taxisignBothSides.Visible		= false;
			distanceRemainingType.Visible	= false;

			SO.AirportRecord.TaxiwaySign taxiwaySign = (SO.AirportRecord.TaxiwaySign)this.sceneryObject;
			heading.Text					= taxiwaySign.Heading.ToString();
			taxisignSize.SelectedItem		= taxiwaySign.Size.ToString();
			taxisignJustification.SelectedItem = taxiwaySign.Justification.ToString();
			taxisignLabel.Text				= taxiwaySign.Label;

			if (FSEnvironment.AirportIsSloped)
			{

				taxisignBothSides.Visible		= true;
				distanceRemainingType.Visible	= true;
				slopedProperties.Visible		= true;

				// Altitude, AGL flag, bank, pitch and their clamp flags are copied into
				// G.SlopedSignProperties rather than into controls on this tab. Anything that
				// reads that object afterwards sees this sign's values.
				G.SlopedSignProperties.Altitude = taxiwaySign.Altitude;
				G.SlopedSignProperties.AltitudeIsAgl = taxiwaySign.IsAGL;
				G.SlopedSignProperties.Bank = taxiwaySign.Bank;
				G.SlopedSignProperties.ClampBank = taxiwaySign.ClampBank;
				G.SlopedSignProperties.Pitch = taxiwaySign.Pitch;
				G.SlopedSignProperties.ClampPitch = taxiwaySign.ClampPitch;
			}

			// The label is parsed with a factor of 0.65. The result carries a parse status and,
			// when parsing succeeds, the rendered symbols.
			TaxiSignArgs args = U.ParseTaxisign(taxiwaySign.Label, 0.65);

			// Only the Ok and Empty statuses are handled. Any other status leaves the image, the
			// error label and the save button as they were.
			if (args.ParseStatus == TaxiSignParseStatus.Ok)
			{
				taxiSignImage.Image = args.Symbols;
			}
			else if (args.ParseStatus == TaxiSignParseStatus.Empty)
			{
				// An empty label clears the preview, hides the error text and disables saving. As
				// a result, a sign cannot be saved without a label.
				taxiSignImage.Image = null;
				taxisignParseError.Text = string.Empty;
				taxisignParseError.Visible = false;
				saveButton.Enabled = false;
			}

			ActiveControl = taxisignProperties;

		}

		/// <summary>
		/// Loads a sceneryObject object
		/// </summary>
		private void LoadTower()
		{
			// Towers show an editable altitude and hide the heading. Altitude is written with
			// default formatting, not the three-decimal format used for starts and vertices.
			tabControl.TabPages.Add(towerProperties);

			altitude.Visible				= true;
			altitude.ReadOnly				= false;
			altitudeLabel.Visible			= true;
			heading.Visible 				= false;

			SO.AirportRecord.Tower tower = (SO.AirportRecord.Tower)this.sceneryObject;
			altitude.Text				= tower.Altitude.ToString();

			ActiveControl = towerProperties;

		}

		/// <summary>
		/// Loads a sceneryObject object
		/// </summary>
		private void LoadExclusionRectangle()
		{
			// The location group is hidden for exclusion rectangles; their extent appears only as
			// the size text below.
			locationGroup.Visible = false;
			forceSkipCompile.Visible = G.ProKeyActive;

			SO.ExclusionRectangle r = (SO.ExclusionRectangle)sceneryObject;
			// When ExcludeAll is set, only that box is ticked. The individual category boxes are
			// not loaded and keep their current state.
			if (r.ExcludeAll == true)
			{
				excludeAll.Checked						= true;
			}
			else
			{
				excludeBeacons.Checked					= r.ExcludeBeacons;
				excludeEffects.Checked					= r.ExcludeEffects;
				excludeExtrusionBridges.Checked			= r.ExcludeExtrusionBridges;
				excludeGNB.Checked						= r.ExcludeGenericBuildings;
				excludeLibraryObjects.Checked			= r.ExcludeLibraryObjects;
				excludeTaxisigns.Checked				= r.ExcludeTaxiwaySigns;
				excludeTriggers.Checked					= r.ExcludeTriggers;
				excludeWindsocks.Checked				= r.ExcludeWindsocks;
			}

			// The size is built as width, " x ", then height. For example, a width of 100 and a
			// height of 50 show as "100 x 50".
			excludeSize.Text						= r.ExcludeWidth.ToString() + " x " + r.ExcludeHeight.ToString();

			// Unlike the other loaders, this one adds its tab only after the controls are filled.
			tabControl.TabPages.Add(excludeProperties);
			ActiveControl = excludeProperties;

		}

		/// <summary>
		/// Loads a sceneryObject object
		/// </summary>
		private void LoadPositionMarker()
		{
			tabControl.TabPages.Add(positionMarkerProperties);

			comment.Text	= sceneryObject.Comment;

			ActiveControl = positionMarkerProperties;

		}

		/// <summary>
		/// Loads a sceneryObject object
		/// </summary>
		private void LoadVertex()
		{
			// The button that sets the vertex altitude is enabled only while
			// SYRITIAEnvironment.Connected is true at load time.
			tabControl.TabPages.Add(vertexProperties);

			setVertexAlt2FsAlt.Enabled		= SYRITIAEnvironment.Connected;
			comment.Text					= sceneryObject.Comment;

			Vertex vertex 					= (Vertex)sceneryObject;

			altitude.Visible				= true;
			altitudeLabel.Visible			= true;

			// Altitude starts read-only. It becomes editable only for a vertex whose parent is a
			// ShapePolygon with TypeCodeName "airportBounds" and EditIndividualPoints true. All
			// other vertices show their altitude without allowing edits.
			altitude.ReadOnly = true;
			if (vertex.Parent.Type == SceneryObjectType.ShapePolygon)
			{
				ShapePoly parent = (ShapePoly)vertex.Parent;
				if (parent.TypeCodeName == "airportBounds" && parent.EditIndividualPoints == true)
				{
					altitude.ReadOnly = false;
				}
			}

			// We don't allow people to tweak these, however the user might want to know what
			// their actual position should be. Also, by tweaking it you get a more refined
			// position, since the display is frequently created by rounding.
			latOffset.Text				= currentObject.Offset.Y.ToString();
			// Latitude comes from the offset's Y and longitude from its X.
			lonOffset.Text				= currentObject.Offset.X.ToString();

			// The format shows three decimals, so 12.3456 shows as "12.346".
			altitude.Text				= vertex.Altitude.ToString("####0.000");

			ActiveControl = vertexProperties;

		}

		/// <summary>
		/// Loads a sceneryObject object
		/// </summary>
		private void LoadLibraryObject()
		{

			// Saving is disabled here and enabled again only after every field and the size have
			// loaded. An exception anywhere in between leaves the save button disabled.
			tabControl.TabPages.Add(libraryObjectProperties);

			altitude.Visible					= true;
			altitude.ReadOnly					= false;
			altitudeLabel.Visible				= true;
			heading.Visible						= true;
			headingLabel.Visible				= true;
			libraryObjectImage.Image			= null;
			saveButton.Enabled					= false;

			forceSkipCompile.Visible			= G.ProKeyActive;

			SO.SceneryObject sceneryObjectLibraryObject = (SO.SceneryObject)this.sceneryObject;

			//	Now get the GUID
			SO.LibraryObject libObj;
			// A fresh LibraryObject is the fallback. If no child of type LibraryObject exists, the
			// GUID, scale and size below come from this default. If several exist, the last one
			// wins.
			libObj = new LibraryObject();

			foreach (SceneryBase sb in sceneryObjectLibraryObject.Items)
			{
				if (sb.Type == SceneryObjectType.LibraryObject)
				{
					libObj = (LibraryObject)sb;
				}
			}
					
			
			//	Pull some checkboxes that we might or might not want
			if (FSEnvironment.TargetVersion != FSVersion.FS98)
			{
				// These four flags are loaded only when the target is not FS98. For FS98 the
				// checkboxes keep their current state.
				libObjNoAutogenSuppressCheckBox.Checked		= sceneryObjectLibraryObject.NoAutogenSuppress;
				libObjNoCrashDetectCheckBox.Checked			= sceneryObjectLibraryObject.NoCrash;
				libObjNoFogCheckBox.Checked					= sceneryObjectLibraryObject.NoFog;
				libObjNoShadowCheckBox.Checked				= sceneryObjectLibraryObject.NoShadow;
			}

			// The record found by GUID supplies the title, the displayed name and the GUID used
			// for the preview image.
			FSLibraryObjectRecord record				= U.GetLibraryObjectRecord(libObj.GUID);

			// The tab title is "User Model" for user facilities and "Library Object" for every
			// other type.
			libraryObjectProperties.Title = record.LibraryObjectType == LibraryObjectType.UserFacility ? "User Model" : "Library Object";

			// The "D" format gives 32 hex digits in hyphenated groups. For FS98 that string is
			// passed through ConvertNewGuid2Old before display.
			libraryObjectGuid.Text						= FSEnvironment.TargetVersion == FSVersion.FS98 ? FSConvert.ConvertNewGuid2Old(libObj.GUID.ToString("D")) : libObj.GUID.ToString("D");
			libraryObjectName.Text						= record.Name;
			libraryObjectScale.Text						= libObj.Scale.ToString();

			libraryObjectImageComplexity.SelectedItem	= sceneryObjectLibraryObject.ImageComplexity.ToString();

			libraryObjectAltitudeIsAgl.Checked			= sceneryObjectLibraryObject.IsAGL;
			altitude.Text								= sceneryObjectLibraryObject.Altitude.ToString();
			heading.Text								= sceneryObjectLibraryObject.Heading.ToString();
			
			libraryObjectBank.Text						= sceneryObjectLibraryObject.Bank.ToString();
			libraryObjectPitch.Text						= sceneryObjectLibraryObject.Pitch.ToString();

			//	LibrayObjects are calculated on the fly
			libraryObjectSize.Text						= U.LibraryObjectDimensions(libObj, (double)libraryObjectScale.Value);

			// The size is calculated from libraryObjectScale.Value, so it depends on the scale
			// text set above having been taken by the control.
			saveButton.Enabled							= true;

			System.Drawing.Bitmap bitmap				= U.GetLibraryObjectImage(record.GUID);
			libraryObjectImage.Image					= U.CreateNewImage(bitmap);
			// The source bitmap is disposed right after CreateNewImage has been given it. The
			// picture box shows the image that CreateNewImage returned.
			bitmap.Dispose();
			
			ActiveControl = libraryObjectProperties;

		}

		/// <summary>
		/// Loads a sceneryObject object
		/// </summary>
		private void LoadFuelTrigger()
		{
			tabControl.TabPages.Add(fuelTriggerProperties);

			heading.Visible				= true;
			headingLabel.Visible		= true;

			forceSkipCompile.Visible	= G.ProKeyActive;

			SO.SceneryObject sceneryObjectFuelTrigger = (SO.SceneryObject)this.sceneryObject;

			if (FSEnvironment.TargetVersion != FSVersion.FS98)
			{
				// As with library objects, these four flags are skipped for FS98 targets.
				fuelTriggerNoAutogenSuppressCheckBox.Checked	= sceneryObjectFuelTrigger.NoAutogenSuppress;
				fuelTriggerNoCrashDetectCheckBox.Checked		= sceneryObjectFuelTrigger.NoCrash;
				fuelTriggerNoFogCheckBox.Checked				= sceneryObjectFuelTrigger.NoFog;
				fuelTriggerNoShadowCheckBox.Checked				= sceneryObjectFuelTrigger.NoShadow;
			}

			// The layout is fixed: the object's first child must be a Trigger, and that trigger's
			// first child a FuelTrigger. An empty Items list throws on the index, and a different
			// type throws on the cast.
			SO.Trigger trigger					= (SO.Trigger)sceneryObjectFuelTrigger.Items[0];
			SE.FuelTrigger fuelTrigger			= (SE.FuelTrigger)trigger.Items[0];

			fuelTriggerImageComplexity.SelectedItem		= sceneryObjectFuelTrigger.ImageComplexity.ToString();

			heading.Text						= sceneryObjectFuelTrigger.Heading.ToString();

			// Each fuel type's value goes into its own combo by its ToString name. A value that is
			// not among a combo's items will not show as selected.
			fuelTriggerAv073.SelectedItem		= fuelTrigger.AV073.ToString();
			fuelTriggerAv087.SelectedItem		= fuelTrigger.AV087.ToString();
			fuelTriggerAv100.SelectedItem		= fuelTrigger.AV100.ToString();
			fuelTriggerAv130.SelectedItem		= fuelTrigger.AV130.ToString();
			fuelTriggerAv145.SelectedItem		= fuelTrigger.AV145.ToString();
			fuelTriggerMogas.SelectedItem		= fuelTrigger.MOGAS.ToString();
			fuelTriggerJet.SelectedItem			= fuelTrigger.JET.ToString();
			fuelTriggerJetA.SelectedItem		= fuelTrigger.JETA.ToString();
			fuelTriggerJetA1.SelectedItem		= fuelTrigger.JETA1.ToString();
			fuelTriggerJetAP.SelectedItem		= fuelTrigger.JETAP.ToString();
			fuelTriggerJetB.SelectedItem		= fuelTrigger.JETB.ToString();
			fuelTriggerJet4.SelectedItem		= fuelTrigger.JET4.ToString();
			fuelTriggerJet5.SelectedItem		= fuelTrigger.JET5.ToString();

			ActiveControl = fuelTriggerProperties;

		}

	}

}
