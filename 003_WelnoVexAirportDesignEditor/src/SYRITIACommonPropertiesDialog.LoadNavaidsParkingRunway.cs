/*
 * Fills the properties dialog with the values of one scenery object: a guide, an NDB, a TACAN, a
 * VOR, one or more parking spots, or a runway. Each top-level loader adds its tab page or pages to
 * tabControl and sets the visibility of the shared heading and altitude controls. It then casts
 * the sceneryObject field to the expected type, copies its values into controls in the current
 * display units, and makes its tab the active control. For navaids, a locked object that is not on
 * an airport gets its identity and location controls disabled. Parking splits into a
 * multi-selection path, which compares every selected spot with the first, and a single-spot path.
 * Runway loading depends on LoadRunwaySetup clearing every optional-feature checkbox before the
 * runway's active features tick them again.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Helpers;
namespace WelnoVex.AirportDesignEditor
{
	public partial class SYRITIACommonPropertiesDialog : Form
	{
		#region --------------- Loading Initialization ---------------
		/// <summary>
		/// Shows the guide tab and heading, sets width limits for the current unit, then fills
		/// length, width, colour, mode and end-bar controls from the guide.
		/// </summary>
		private void LoadGuide()
		{
			tabControl.TabPages.Add(guideProperties);
			heading.Visible = true;
			headingLabel.Visible = true;

			// The width limits depend on the dimension unit: 0.25 to 7.5 in feet, otherwise 0.1 to
			// 2.5. They are set before the width value is written.
			if (Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Feet)
			{
				guideWidth.Minimum = 0.25M;
				guideWidth.Maximum = 7.5M;
			}
			else
			{
				guideWidth.Minimum = 0.1M;
				guideWidth.Maximum = 2.5M;
			}

			// The cast throws InvalidCastException if sceneryObject is not a Guide, so this loader
			// must only be called for guide objects.
			var guide = (Flightsim.Scenery.SceneryElement.Guide)this.sceneryObject;
			if (guide.ApproachGuide)
			{
				// Approach guides show their length in nautical miles. A feet value is first
				// divided by 3.2808399 to give metres, then by 1852. For example, 6076.1 ft
				// becomes about 1852 m, then 1.0 NM, which is shown as "1.0" by the "##0.0"
				// format.
				var length = guide.Length;
				if (Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Feet)
					length /= 3.2808399f;
				length /= 1852.0;
				guideLength.Text = length.ToString("##0.0");
				guideLengthUnits.Text = "NM";
			}
			else
			{
				// Airport-mode guides show the stored length unchanged, labelled with the name of
				// the current dimension unit.
				guideLength.Text = guide.Length.ToString();
				guideLengthUnits.Text = Flightsim.Common.DefinedUnits.Dimension.ToString();
			}
			guideWidth.Text = guide.Width.ToString();
			guideWidthUnits.Text = Flightsim.Common.DefinedUnits.Dimension.ToString();
			guideColor.BackColor = guide.DisplayColor;

			guideDesignMode.Text = guide.ApproachGuide ? "Approach Mode Guide" : "Airport Mode Guide";
			heading.Text = guide.Heading.ToString();
			// The checkbox is the inverse of NoEndBars, so it is ticked when end bars are drawn.
			guidelineDrawEndBars.Checked = !guide.NoEndBars;
            ActiveControl = guideProperties;
		}

		/// <summary>
		/// Shows the NDB tab, hides the heading, shows the altitude, and copies the NDB's fields
		/// into the NDB controls.
		/// </summary>
		private void LoadNdb()
		{
			tabControl.TabPages.Add(ndbProperties);
			heading.Visible = false;
			headingLabel.Visible = false;
			altitude.Visible = true;
			altitudeLabel.Visible = true;

			// The force-skip-compile option is shown only while G.ProKeyActive is true.
			forceSkipCompile.Visible = G.ProKeyActive;

			ndbRangeUnits.Text = "NM";

			var ndb = (Flightsim.Scenery.SceneryObject.Ndb)this.sceneryObject;
			// Only the combination of a Locked status and not being on an airport disables
			// magnetic variation, region, ident and the location group. Frequency, range, type and
			// name stay editable. Both branches set Enabled explicitly, because these controls,
			// and the shared locationGroup, keep whatever state an earlier load left them in.
			if (ndb.LockStatus == Flightsim.Enumerations.LockStatus.Locked && !ndb.OnAirport)
			{
				ndbMagVar.Enabled = false;
				ndbRegion.Enabled = false;
				ndbIdent.Enabled = false;

				locationGroup.Enabled = false;
			}
			else
			{
				ndbMagVar.Enabled = true;
				ndbRegion.Enabled = true;
				ndbIdent.Enabled = true;

				locationGroup.Enabled = true;
			}
			// Altitude always shows three decimals, so 12.5 appears as "12.500".
			altitude.Text = ndb.Altitude.ToString("#####0.000");
			ndbType.SelectedItem = ndb.NdbType.ToString();
			ndbFrequency.Text = ndb.Frequency.ToString();
			ndbRange.Text = ndb.Range.ToString();
			ndbMagVar.Text = ndb.MagVar.ToString();
			ndbRegion.Text = ndb.Region;
			ndbIdent.Text = ndb.Ident;
			ndbName.Text = ndb.NdbName;
			// Shows how far the NDB now sits from its stock location, computed with the
			// environment's configured coordinate math method and shown unformatted.
			ndbDistanceFromStock.Text = Flightsim.Helpers.FSCoordMath.DistanceBetweenPoints(ndb.Position, ndb.StockLocation, Flightsim.Helpers.FSEnvironment.CoordMathMethod).ToString();
            ActiveControl = ndbProperties;
        }

		/// <summary>
		/// Shows the TACAN tab, fits the range spinner to the distance unit, and fills the TACAN
		/// controls, with the same lock rule as the other navaids.
		/// </summary>
		private void LoadTacan()
		{
			tabControl.TabPages.Add(tacanProperties);

			forceSkipCompile.Visible = G.ProKeyActive;

			// Nautical allows one decimal in steps of 0.1 up to 300. Miles and Kilometers allow
			// whole numbers in steps of 10 and 5. A distance unit not matched by any case leaves
			// the spinner's limits and increment as they were.
			switch (Flightsim.Common.DefinedUnits.Distance)
			{
				case Flightsim.Enumerations.DistanceUnits.Miles:
					tacanRange.Maximum = 1822835;
					tacanRange.DecimalPlaces = 0;
					tacanRange.Increment = 10;
					break;
				case Flightsim.Enumerations.DistanceUnits.Kilometers:
					tacanRange.Maximum = 555600;
					tacanRange.DecimalPlaces = 0;
					tacanRange.Increment = 5;
					break;
				case Flightsim.Enumerations.DistanceUnits.Nautical:
					tacanRange.Maximum = 300;
					tacanRange.DecimalPlaces = 1;
					tacanRange.Increment = 0.1M;
					break;
			}

			heading.Visible = false;
			headingLabel.Visible = false;

			altitude.Visible = true;
			altitudeLabel.Visible = true;
			altitude.ReadOnly = false;

			tacanRangeUnits.Text = Flightsim.Common.DefinedUnits.Distance.ToString();

			var tacan = (Flightsim.Scenery.SceneryObject.Tacan)this.sceneryObject;
			// A locked TACAN that is not on an airport has its DME, ident, range, magnetic
			// variation, region and location controls disabled. Channel and name stay editable.
			if (tacan.LockStatus == Flightsim.Enumerations.LockStatus.Locked && !tacan.OnAirport)
			{
				dmeOnly.Enabled = false;
				tacanIdent.Enabled = false;
				tacanRange.Enabled = false;
				tacanMagVar.Enabled = false;
				tacanRegionID.Enabled = false;

				locationGroup.Enabled = false;
			}
			else
			{
				dmeOnly.Enabled = true;
				tacanIdent.Enabled = true;
				tacanRange.Enabled = true;
				tacanMagVar.Enabled = true;
				tacanRegionID.Enabled = true;

				locationGroup.Enabled = true;
			}

			altitude.Text = tacan.Altitude.ToString("#####0.000");
			// The channel is stored as a string and copied as is; range and magnetic variation are
			// converted with ToString.
			tacanChannel.Text = tacan.Channel;
			tacanRange.Text = tacan.Range.ToString();
			tacanMagVar.Text = tacan.MagVar.ToString();
			tacanRegionID.Text = tacan.Region;
			tacanIdent.Text = tacan.TacanIdent;
			tacanName.Text = tacan.TacanName;
			tacanDmeOnly.Checked = tacan.DMEOnly;
			ActiveControl = tacanProperties;
		}

		/// <summary>
		/// Shows the VOR tab and fills the VOR controls. Range limits and the lock rule follow the
		/// same pattern as the TACAN loader.
		/// </summary>
		private void LoadVor()
		{
			tabControl.TabPages.Add(vorProperties);

			forceSkipCompile.Visible = G.ProKeyActive;

			switch (Flightsim.Common.DefinedUnits.Distance)
			{
				case Flightsim.Enumerations.DistanceUnits.Miles:
					vorRange.Maximum = 1822835;
					vorRange.DecimalPlaces = 0;
					vorRange.Increment = 10;
					break;
				case Flightsim.Enumerations.DistanceUnits.Kilometers:
					vorRange.Maximum = 555600;
					vorRange.DecimalPlaces = 0;
					vorRange.Increment = 5;
					break;
				case Flightsim.Enumerations.DistanceUnits.Nautical:
					vorRange.Maximum = 300;
					vorRange.DecimalPlaces = 1;
					vorRange.Increment = 0.1M;
					break;
			}

			heading.Visible = false;
			headingLabel.Visible = false;

			altitude.Visible = true;
			altitudeLabel.Visible = true;
			altitude.ReadOnly = false;

			vorRangeUnits.Text = Flightsim.Common.DefinedUnits.Distance.ToString();

			var vor = (Flightsim.Scenery.SceneryObject.Vor)this.sceneryObject;
			// The lock disables all three VOR/DME radio buttons together with ident, range,
			// magnetic variation, region and location. The type, frequency and name controls stay
			// editable.
			if (vor.LockStatus == Flightsim.Enumerations.LockStatus.Locked && !vor.OnAirport)
			{
				dmeOnly.Enabled = false;
				vorAndDme.Enabled = false;
				vorOnly.Enabled = false;
				vorIdent.Enabled = false;
				vorRange.Enabled = false;
				vorMagVar.Enabled = false;
				vorRegionID.Enabled = false;

				locationGroup.Enabled = false;
			}
			else
			{
				dmeOnly.Enabled = true;
				vorAndDme.Enabled = true;
				vorOnly.Enabled = true;
				vorIdent.Enabled = true;
				vorRange.Enabled = true;
				vorMagVar.Enabled = true;
				vorRegionID.Enabled = true;

				locationGroup.Enabled = true;
			}

			altitude.Text = vor.Altitude.ToString("#####0.000");
			vorType.SelectedItem = vor.VorType.ToString();
			vorFrequency.Text = vor.Frequency.ToString();
			vorRange.Text = vor.Range.ToString();
			vorMagVar.Text = vor.MagVar.ToString();
			vorRegionID.Text = vor.RegionID;
			vorIdent.Text = vor.Ident;
			vorName.Text = vor.VorName;
			// The radio button comes from two flags. DmeOnly with DmePresent selects DME-only, and
			// DmePresent alone selects VOR and DME. Every other case, including DmeOnly without
			// DmePresent, falls through to VOR-only.
			if (vor.DmeOnly && vor.DmePresent) dmeOnly.Checked = true;
			else if (!vor.DmeOnly && vor.DmePresent) vorAndDme.Checked = true;
			else vorOnly.Checked = true;

			ActiveControl = vorProperties;
		}

		/// <summary>
		/// Shows the parking tab, unit labels and the tee-offset group, then delegates to the
		/// multi-selection or single-spot loader.
		/// </summary>
		private void LoadParking()
		{
			tabControl.TabPages.Add(parkingProperties);

			headingLabel.Visible = true;
			heading.Visible = true;
			radiusUnits.Text = Flightsim.Common.DefinedUnits.Parking.ToString();
			teeOffsetUnits.Text = "Values in " + Flightsim.Common.DefinedUnits.Dimension.ToString();
			// Resets the codes box to white here because the multi-selection path paints it
			// PaleGreen when codes differ, and that colour would otherwise carry over to the next
			// load.
			codes.BackColor = Color.White;
			//Show the TeeOffset group only on FSX and P3D
			if (Flightsim.Helpers.FSEnvironment.TargetVersion == Flightsim.Enumerations.FSVersion.FSX ||
				Flightsim.Helpers.FSEnvironment.TargetVersion == Flightsim.Enumerations.FSVersion.P34 ||
				Flightsim.Helpers.FSEnvironment.TargetVersion == Flightsim.Enumerations.FSVersion.P35 ||
				Flightsim.Helpers.FSEnvironment.TargetVersion == Flightsim.Enumerations.FSVersion.P36 ||
				Flightsim.Helpers.FSEnvironment.TargetVersion == Flightsim.Enumerations.FSVersion.P37)
			{
				// Any other target, such as FS9, gets the tee-offset group hidden.
				tOffsetsGroup.Visible = true;
			}
			else
			{
				tOffsetsGroup.Visible = false;
			}

            // The choice depends on the global selection, not on sceneryObject. Only the
            // single-spot path reads sceneryObject.
            if (G.Selection.MultipleSelected)
            {
                LoadParkingMultiSelect();
            }
            else
            {
                LoadParkingSingleSelect();
            }
            ActiveControl = parkingProperties;
		}

		/// <summary>
		/// Hides the per-spot controls (number, latitude, longitude) and shows the option to copy
		/// the first spot's properties. Each field is filled only when all selected spots share its
		/// value.
		/// </summary>
		private void LoadParkingMultiSelect()
		{
			multipleSelection.Visible = true;
			parkingNumber.Visible = false;
			parkingNumberLabel.Visible = false;

			latitude.Visible = false;
			latitudeLabel.Visible = false;
			longitude.Visible = false;
			longitudeLabel.Visible = false;

			setParkingPropertiesToFirst.Visible = true;

			// The sameParking flags are fields, so their results outlast this call. Each starts
			// true and is cleared on the first mismatch, and never set back to true.
			sameParkingCodes = true;
			sameParkingHeading = true;
			sameParkingName = true;
			sameParkingRadius = true;
			sameParkingT1 = true;
			sameParkingT2 = true;
			sameParkingT3 = true;
			sameParkingT4 = true;
			sameParkingType = true;
			sameParkingPushbackDirection = true;

			var	selectionCount = G.Selection.Count;
            var firstParkingItem = (Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayParking)G.Selection.FirstSelected.SceneryObject;

            // The loop starts at index 1 and compares Items[1] onward with FirstSelected. For
            // example, with three spots of radius 10, 10 and 12, sameParkingRadius turns false at
            // index 2, and the radius box is left blank.
            for (int index = 1;index < selectionCount;++index)
			{
                var parkingItem = (Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayParking)G.Selection.Items[index].SceneryObject;
				
				if (firstParkingItem.ParkingName != parkingItem.ParkingName) sameParkingName = false;
				if (firstParkingItem.Radius != parkingItem.Radius) sameParkingRadius = false;
				if (firstParkingItem.ParkingType != parkingItem.ParkingType) sameParkingType = false;
				if (firstParkingItem.TeeOffset1 != parkingItem.TeeOffset1) sameParkingT1 = false;
				if (firstParkingItem.TeeOffset2 != parkingItem.TeeOffset2) sameParkingT2 = false;
				if (firstParkingItem.TeeOffset3 != parkingItem.TeeOffset3) sameParkingT3 = false;
				if (firstParkingItem.TeeOffset4 != parkingItem.TeeOffset4) sameParkingT4 = false;
				if (firstParkingItem.AirlineCodes != parkingItem.AirlineCodes) sameParkingCodes = false;
				if (firstParkingItem.Heading != parkingItem.Heading) sameParkingHeading = false;
				if (firstParkingItem.Pushback != parkingItem.Pushback) sameParkingPushbackDirection = false;
			}

            // Fields whose values differ are shown blank, or with no combo selection
            // (SelectedIndex -1), rather than showing the first spot's value.
            heading.Text = sameParkingHeading == true ? firstParkingItem.Heading.ToString() : string.Empty;
            if (sameParkingName)
            {
                parkingName.SelectedItem = firstParkingItem.ParkingName.ToString();
            }
            else
            {
                parkingName.SelectedIndex = -1;
            }

            if (sameParkingType)
            {
                parkingType.SelectedItem = firstParkingItem.ParkingType.ToString();
            }
            else
            {
                parkingType.SelectedIndex = -1;
            }
            if (sameParkingPushbackDirection)
            {
                parkingPushbackDirection.SelectedItem = firstParkingItem.Pushback.ToString();
            }
            else
            {
                parkingPushbackDirection.SelectedIndex = -1;
            }
            if (sameParkingRadius)
			{
                var radius = firstParkingItem.Radius;
				// The stored radius is multiplied by 3.2808399 only when parking units are feet. A
				// radius of 10 therefore shows as about 32.808.
				if (Flightsim.Common.DefinedUnits.Parking == Flightsim.Enumerations.ParkingUnits.Feet)
					radius *= 3.2808399f;
				parkingRadius.Text = radius.ToString();
			}
			else
			{
				parkingRadius.Text = string.Empty;
			}
			// Tee offsets use the dimension unit, not the parking unit, and the factor 3.28084
			// when that unit is feet. Otherwise the stored value is shown unchanged.
			if (sameParkingT1 == false)
				t1.Text = string.Empty;
			else
                t1.Text = Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Feet ? (firstParkingItem.TeeOffset1 * (float)3.28084).ToString() : firstParkingItem.TeeOffset1.ToString();

			if (sameParkingT2 == false)
				t2.Text = string.Empty;
			else
                t2.Text = Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Feet ? (firstParkingItem.TeeOffset2 * (float)3.28084).ToString() : firstParkingItem.TeeOffset2.ToString();
            if (sameParkingT3 == false)
                t3.Text = string.Empty;
            else
                t3.Text = Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Feet ? (firstParkingItem.TeeOffset3 * (float)3.28084).ToString() : firstParkingItem.TeeOffset3.ToString();
            if (sameParkingT4 == false)
				t4.Text = string.Empty;
			else
                t4.Text = Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Feet ? (firstParkingItem.TeeOffset4 * (float)3.28084).ToString() : firstParkingItem.TeeOffset4.ToString();
            if (sameParkingCodes)
			{
				codes.Text = firstParkingItem.AirlineCodes;
			}
			else
			{
				codes.Text = string.Empty;
				// Mixed airline codes leave the box empty and tinted PaleGreen, so it looks
				// different from a spot that really has no codes.
				codes.BackColor = Color.PaleGreen;
			}
		}

		/// <summary>
		/// Loads a single parking spot from sceneryObject, including its number, position, airline
		/// lists and, on sloped airports, its altitude.
		/// </summary>
		private void LoadParkingSingleSelect()
		{
			var parkingItem = (Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayParking)this.sceneryObject;

            parkingNumber.Visible = true;
            parkingNumberLabel.Visible = true;

            setParkingPropertiesToFirst.Visible = false;
            // These defaults write to the scenery object itself, not just the dialog. A type of
            // None becomes Ramp_GA_Small and a name of None becomes Parking before the combos are
            // filled.
            if (parkingItem.ParkingType == Flightsim.Enumerations.ParkingType.None)
            {
                parkingItem.ParkingType = Flightsim.Enumerations.ParkingType.Ramp_GA_Small;
            }
            if (parkingItem.ParkingName == Flightsim.Enumerations.ParkingName.None)
            {
                parkingItem.ParkingName = Flightsim.Enumerations.ParkingName.Parking;
            }

            // VDP_Gate and Gate_Ramp spots get all airline-code controls disabled. Every other
            // type enables them.
            if ((int)parkingItem.ParkingType == (int)Flightsim.Enumerations.ParkingType.VDP_Gate ||
                (int)parkingItem.ParkingType == (int)Flightsim.Enumerations.ParkingType.Gate_Ramp)
            {
                airlines.Enabled = false;
                mruAirlineList.Enabled = false;
                codes.Enabled = false;
                addAirlineCode.Enabled = false;
                addMRUCode.Enabled = false;
            }
            else
            {
                airlines.Enabled = true;
                mruAirlineList.Enabled = true;
                codes.Enabled = true;
                addAirlineCode.Enabled = true;
                addMRUCode.Enabled = true;
            }
            // Rebuilds the recently used airline list from mruList and selects the first entry,
            // but only when the list is not empty.
            mruAirlineList.Items.Clear();
            foreach (var item in mruList)
            {
                mruAirlineList.Items.Add(item);
            }

            if (mruAirlineList.Items.Count > 0)
            {
                mruAirlineList.SelectedIndex = 0;
            }

            latitude.Text = parkingItem.Position.Latitude.Value;
            longitude.Text = parkingItem.Position.Longitude.Value;
            heading.Text = parkingItem.Heading.ToString();
            parkingName.SelectedItem = parkingItem.ParkingName.ToString();
            U.InRangeValue(parkingNumber, (decimal)parkingItem.Number);
            parkingType.SelectedItem = parkingItem.ParkingType.ToString();
            parkingPushbackDirection.SelectedItem = parkingItem.Pushback.ToString();
            var radiusValue = parkingItem.Radius;
            // The radius follows the same feet conversion as the multi-selection path before being
            // passed to U.InRangeValue.
            if (Flightsim.Common.DefinedUnits.Parking == Flightsim.Enumerations.ParkingUnits.Feet)
                radiusValue *= 3.2808399f;
            U.InRangeValue(parkingRadius, (decimal)radiusValue);
            // Each tee offset is converted with 3.28084 when the dimension unit is feet, then
            // passed to U.InRangeValue.
            if (Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Feet)
            {
                U.InRangeValue(t1, (decimal)(parkingItem.TeeOffset1 * (float)3.28084));
            }
            else
            {
                U.InRangeValue(t1, (decimal)parkingItem.TeeOffset1);
            }
            if (Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Feet)
            {
                U.InRangeValue(t2, (decimal)(parkingItem.TeeOffset2 * (float)3.28084));
            }
            else
            {
                U.InRangeValue(t2, (decimal)parkingItem.TeeOffset2);
            }
            if (Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Feet)
            {
                U.InRangeValue(t3, (decimal)(parkingItem.TeeOffset3 * (float)3.28084));
            }
            else
            {
                U.InRangeValue(t3, (decimal)parkingItem.TeeOffset3);
            }
            if (Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Feet)
            {
                U.InRangeValue(t4, (decimal)(parkingItem.TeeOffset4 * (float)3.28084));
            }
            else
            {
                U.InRangeValue(t4, (decimal)parkingItem.TeeOffset4);
            }
            codes.Text = parkingItem.AirlineCodes;
            
            // When the airport is not sloped, this method leaves the altitude controls' visibility
            // and contents as they were.
            if (Flightsim.Helpers.FSEnvironment.AirportIsSloped) // airport type must be one that supports elevation
            {
                altitude.Visible = true;
                altitude.ReadOnly = false;
                altitudeLabel.Visible = true;
                altitude.Text = parkingItem.Altitude.ToString("#####0.000");
            }
		}

		/// <summary>
		/// Loads a runway across six tabs. Setup runs first and clears all feature checkboxes, then
		/// each active feature ticks its box and enables its group. Inactive features remain
		/// cleared.
		/// </summary>
		private void LoadRunway()
		{
			LoadRunwaySetup();
			// The cast runway is stored in the runway field and also passed to the marking, light
			// and end loaders below.
			runway = (Flightsim.Scenery.SceneryObject.AirportRecord.Runway)this.sceneryObject;

			// Altitude is shown with three decimals, as in the other loaders.
			altitude.Text = runway.Altitude.ToString("####0.000");
			heading.Text = runway.Heading.ToString();
			LoadRunwayGeneral();
			if (runway.PrimaryApproachLights.Active)
			{
				gotRunwayPrimaryApproachLights.Checked = true;
				groupRunwayPrimaryApproachLights.Enabled = true;
			}
			if (runway.SecondaryApproachLights.Active)
			{
				gotRunwaySecondaryApproachLights.Checked = true;
				groupRunwaySecondaryApproachLights.Enabled = true;
			}
			if (runway.PrimaryLeftVasi.Active)
			{
				gotRunwayPrimaryLeftVasi.Checked = true;
				groupRunwayPrimaryLeftVasi.Enabled = true;
			}
			if (runway.PrimaryRightVasi.Active)
			{
				gotRunwayPrimaryRightVasi.Checked = true;
				groupRunwayPrimaryRightVasi.Enabled = true;
			}
			if (runway.SecondaryLeftVasi.Active)
			{
				gotRunwaySecondaryLeftVasi.Checked = true;
				groupRunwaySecondaryLeftVasi.Enabled = true;
			}
			if (runway.SecondaryRightVasi.Active)
			{
				gotRunwaySecondaryRightVasi.Checked = true;
				groupRunwaySecondaryRightVasi.Enabled = true;
			}
			if (runway.PrimaryExtension.Active)
			{
				gotRunwayPrimaryExtension.Checked = true;
				groupRunwayPrimaryExtension.Enabled = true;
				// A Blastpad extension selects the blastpad radio. Any other extension type
				// selects the overrun radio.
				if (runway.PrimaryExtension.ExtensionType == Flightsim.Enumerations.RunwayExtensionType.Blastpad)
				{
					runwayPrimaryBlastpadSelected.Checked = true;
				}
				else
				{
					runwayPrimaryOverrunSelected.Checked = true;
				}
			}
			if (runway.SecondaryExtension.Active)
			{
				gotRunwaySecondaryExtension.Checked = true;
				groupRunwaySecondaryExtension.Enabled = true;
				if (runway.SecondaryExtension.ExtensionType == Flightsim.Enumerations.RunwayExtensionType.Blastpad)
				{
					runwaySecondaryBlastpadSelected.Checked = true;
				}
				else
				{
					runwaySecondaryOverrunSelected.Checked = true;
				}
			}
			if (runway.PrimaryOffsetThreshold.Active)
			{
				gotRunwayPrimaryOffsetThreshold.Checked = true;
				groupRunwayPrimaryOffsetThreshold.Enabled = true;
			}
			if (runway.SecondaryOffsetThreshold.Active)
			{
				gotRunwaySecondaryOffsetThreshold.Checked = true;
				groupRunwaySecondaryOffsetThreshold.Enabled = true;
			}
			// The detail loaders run after the feature flags have been applied, in the order
			// markings, lights, primary end, secondary end.
			LoadRunwayMarkings(runway);
			LoadRunwayLights(runway);
			LoadPrimaryEnd(runway);
			LoadSecondaryEnd(runway);
			ActiveControl = runwayProperties;
		}

		/// <summary>
		/// Adds the six runway tabs in display order, labels the unit fields, and resets every
		/// optional feature to unchecked with its group disabled.
		/// </summary>
		private void LoadRunwaySetup()
		{
			tabControl.TabPages.Add(runwayProperties);
			tabControl.TabPages.Add(runwayPatternProperties);
			tabControl.TabPages.Add(runwayMarkingProperties);
			tabControl.TabPages.Add(runwayLightProperties);
			tabControl.TabPages.Add(runwayPrimaryProperties);
			tabControl.TabPages.Add(runwaySecondaryProperties);

			altitudeLabel.Visible = true;
			altitude.Visible = true;

			headingLabel.Visible = true;
			heading.Visible = true;

			forceSkipCompile.Visible = G.ProKeyActive;

			runwayWidthUnits.Text = Flightsim.Common.DefinedUnits.Dimension.ToString();
			runwayLengthUnits.Text = Flightsim.Common.DefinedUnits.Dimension.ToString();
			runwayPatternAltitudeUnits.Text = Flightsim.Common.DefinedUnits.Altitude.ToString();
            runwayPrimaryOverrunLengthUnits.Text = Flightsim.Common.DefinedUnits.Dimension.ToString();
			runwayPrimaryOffsetThresholdLengthUnits.Text = Flightsim.Common.DefinedUnits.Dimension.ToString();
			runwaySecondaryOverrunLengthUnits.Text = Flightsim.Common.DefinedUnits.Dimension.ToString();
			runwaySecondaryOffsetThresholdLengthUnits.Text = Flightsim.Common.DefinedUnits.Dimension.ToString();

			// The reset is needed because these controls keep their state between loads. Without
			// it, features from a previously shown runway would stay ticked, since LoadRunway only
			// ever sets them to true.
			gotRunwayPrimaryApproachLights.Checked = false;
			gotRunwayPrimaryLeftVasi.Checked = false;
			gotRunwayPrimaryOffsetThreshold.Checked = false;
			gotRunwayPrimaryExtension.Checked = false;
			gotRunwayPrimaryRightVasi.Checked = false;
			gotRunwaySecondaryApproachLights.Checked = false;
			groupRunwayPrimaryApproachLights.Enabled = false;
			groupRunwayPrimaryOffsetThreshold.Enabled = false;
			groupRunwayPrimaryExtension.Enabled = false;
			groupRunwayPrimaryRightVasi.Enabled = false;
			groupRunwayPrimaryLeftVasi.Enabled = false;
			groupRunwaySecondaryApproachLights.Enabled = false;
			gotRunwaySecondaryLeftVasi.Checked = false;
			gotRunwaySecondaryOffsetThreshold.Checked = false;
			gotRunwaySecondaryExtension.Checked = false;
			gotRunwaySecondaryRightVasi.Checked = false;
			groupRunwaySecondaryOffsetThreshold.Enabled = false;
			groupRunwaySecondaryExtension.Enabled = false;
			groupRunwaySecondaryRightVasi.Enabled = false;
			groupRunwaySecondaryLeftVasi.Enabled = false;
			// For FS9 the extension groups are titled Blastpad and the overrun radios are hidden.
			// Any other target shows both choices.
			if (Flightsim.Helpers.FSEnvironment.TargetVersion == Flightsim.Enumerations.FSVersion.FS9)
			{
				groupRunwayPrimaryExtension.Text = "Blastpad";
				groupRunwaySecondaryExtension.Text = "Blastpad";
				runwayPrimaryOverrunSelected.Visible = false;
				runwaySecondaryOverrunSelected.Visible = false;
			}
			else
			{
				//FSX Comaptible 
				runwayPrimaryOverrunSelected.Visible = true;
				runwaySecondaryOverrunSelected.Visible = true;
				groupRunwayPrimaryExtension.Text = "Blastpad/Overrun";
				groupRunwaySecondaryExtension.Text = "Blastpad/Overrun";
			}
		}

		#endregion
	}
}
