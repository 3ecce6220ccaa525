namespace WelnoVex.AirportDesignEditor
{
    partial class SYRITIACommonPropertiesDialog
    {
        private void InitializeComponentPart2()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SYRITIACommonPropertiesDialog));
            this.airportProperties.Controls.Add(this.airportTestRadius);
            this.airportProperties.Controls.Add(this.label70);
            this.airportProperties.Controls.Add(this.aptTrafficScalar);
            this.airportProperties.Controls.Add(this.groupBox3);
            resources.ApplyResources(this.airportProperties, "airportProperties");
            this.airportProperties.Name = "airportProperties";
            this.airportProperties.Selected = false;
            resources.ApplyResources(this.setSlopedButton, "setSlopedButton");
            this.setSlopedButton.Name = "setSlopedButton";
            this.setSlopedButton.UseVisualStyleBackColor = true;
            this.setSlopedButton.Click += new System.EventHandler(this.OnSetSlopedButton_Click);
            resources.ApplyResources(this.projectFolder, "projectFolder");
            this.projectFolder.Name = "projectFolder";
            this.projectFolder.ReadOnly = true;
            this.projectFolder.MouseHover += new System.EventHandler(this.OnProjectFolderMouseHover);
            resources.ApplyResources(this.projectName, "projectName");
            this.projectName.Name = "projectName";
            this.projectName.ReadOnly = true;
            this.projectName.MouseHover += new System.EventHandler(this.OnProjectNameMouseHover);
            resources.ApplyResources(this.projectFolderLabel, "projectFolderLabel");
            this.projectFolderLabel.Name = "projectFolderLabel";
            resources.ApplyResources(this.projectNameLabel, "projectNameLabel");
            this.projectNameLabel.Name = "projectNameLabel";
            this.groupBox2.Controls.Add(this.label133);
            this.groupBox2.Controls.Add(this.minorVersion);
            this.groupBox2.Controls.Add(this.label131);
            this.groupBox2.Controls.Add(this.majorVersion);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            resources.ApplyResources(this.label133, "label133");
            this.label133.Name = "label133";
            resources.ApplyResources(this.minorVersion, "minorVersion");
            this.minorVersion.Maximum = new decimal(new int[] {
            99,
            0,
            0,
            0});
            this.minorVersion.Name = "minorVersion";
            resources.ApplyResources(this.label131, "label131");
            this.label131.Name = "label131";
            resources.ApplyResources(this.majorVersion, "majorVersion");
            this.majorVersion.Maximum = new decimal(new int[] {
            99,
            0,
            0,
            0});
            this.majorVersion.Name = "majorVersion";
            resources.ApplyResources(this.airportIsStock, "airportIsStock");
            this.airportIsStock.Name = "airportIsStock";
            this.airportIsStock.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.airportTestRadiusUnits, "airportTestRadiusUnits");
            this.airportTestRadiusUnits.Name = "airportTestRadiusUnits";
            resources.ApplyResources(this.label71, "label71");
            this.label71.Name = "label71";
            resources.ApplyResources(this.airportTestRadius, "airportTestRadius");
            this.airportTestRadius.Maximum = new decimal(new int[] {
            10000000,
            0,
            0,
            0});
            this.airportTestRadius.Name = "airportTestRadius";
            this.airportTestRadius.Value = new decimal(new int[] {
            5000,
            0,
            0,
            0});
            resources.ApplyResources(this.label70, "label70");
            this.label70.Name = "label70";
            this.aptTrafficScalar.DecimalPlaces = 2;
            this.aptTrafficScalar.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            resources.ApplyResources(this.aptTrafficScalar, "aptTrafficScalar");
            this.aptTrafficScalar.Maximum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.aptTrafficScalar.Name = "aptTrafficScalar";
            this.groupBox3.Controls.Add(this.airportRegionID);
            this.groupBox3.Controls.Add(this.label174);
            this.groupBox3.Controls.Add(this.aptICAO);
            this.groupBox3.Controls.Add(this.airportRevisedAltitude);
            this.groupBox3.Controls.Add(this.aptMagVar);
            this.groupBox3.Controls.Add(this.label34);
            this.groupBox3.Controls.Add(this.label9);
            this.groupBox3.Controls.Add(this.label8);
            this.groupBox3.Controls.Add(this.label7);
            this.groupBox3.Controls.Add(this.label6);
            this.groupBox3.Controls.Add(this.label5);
            this.groupBox3.Controls.Add(this.aptName);
            this.groupBox3.Controls.Add(this.aptCity);
            this.groupBox3.Controls.Add(this.aptState);
            this.groupBox3.Controls.Add(this.aptCountry);
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            resources.ApplyResources(this.airportRegionID, "airportRegionID");
            this.airportRegionID.Name = "airportRegionID";
            this.airportRegionID.ReadOnly = true;
            resources.ApplyResources(this.label174, "label174");
            this.label174.Name = "label174";
            this.aptICAO.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.aptICAO.Flags = 0;
            this.aptICAO.InvalidChars = new char[] {
        '%',
        '\'',
        '*',
        '"',
        '+',
        '?',
        '>',
        '<',
        ':',
        '\\'};
            resources.ApplyResources(this.aptICAO, "aptICAO");
            this.aptICAO.Name = "aptICAO";
            resources.ApplyResources(this.airportRevisedAltitude, "airportRevisedAltitude");
            this.airportRevisedAltitude.ForeColor = System.Drawing.Color.Red;
            this.airportRevisedAltitude.Name = "airportRevisedAltitude";
            this.aptMagVar.DecimalPlaces = 2;
            this.aptMagVar.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            resources.ApplyResources(this.aptMagVar, "aptMagVar");
            this.aptMagVar.Maximum = new decimal(new int[] {
            180,
            0,
            0,
            0});
            this.aptMagVar.Minimum = new decimal(new int[] {
            180,
            0,
            0,
            -2147483648});
            this.aptMagVar.Name = "aptMagVar";
            resources.ApplyResources(this.label34, "label34");
            this.label34.Name = "label34";
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            resources.ApplyResources(this.aptName, "aptName");
            this.aptName.Name = "aptName";
            this.aptName.TextChanged += new System.EventHandler(this.aptName_TextChanged);
            resources.ApplyResources(this.aptCity, "aptCity");
            this.aptCity.Name = "aptCity";
            this.aptCity.TextChanged += new System.EventHandler(this.aptCity_TextChanged);
            resources.ApplyResources(this.aptState, "aptState");
            this.aptState.Name = "aptState";
            this.aptState.TextChanged += new System.EventHandler(this.aptState_TextChanged);
            resources.ApplyResources(this.aptCountry, "aptCountry");
            this.aptCountry.Name = "aptCountry";
            this.aptCountry.TextChanged += new System.EventHandler(this.aptCountry_TextChanged);
            this.parkingProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.parkingProperties.Controls.Add(this.parkingPushbackDirectionLabel);
            this.parkingProperties.Controls.Add(this.parkingPushbackDirection);
            this.parkingProperties.Controls.Add(this.setParkingPropertiesToFirst);
            this.parkingProperties.Controls.Add(this.radiusUnits);
            this.parkingProperties.Controls.Add(this.groupBox4);
            this.parkingProperties.Controls.Add(this.tOffsetsGroup);
            this.parkingProperties.Controls.Add(this.label2);
            this.parkingProperties.Controls.Add(this.label3);
            this.parkingProperties.Controls.Add(this.parkingRadius);
            this.parkingProperties.Controls.Add(this.parkingType);
            this.parkingProperties.Controls.Add(this.parkingNumberLabel);
            this.parkingProperties.Controls.Add(this.parkingName);
            this.parkingProperties.Controls.Add(this.label4);
            this.parkingProperties.Controls.Add(this.parkingNumber);
            resources.ApplyResources(this.parkingProperties, "parkingProperties");
            this.parkingProperties.Name = "parkingProperties";
            this.parkingProperties.Selected = false;
            resources.ApplyResources(this.parkingPushbackDirectionLabel, "parkingPushbackDirectionLabel");
            this.parkingPushbackDirectionLabel.Name = "parkingPushbackDirectionLabel";
            this.parkingPushbackDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.parkingPushbackDirection.FormattingEnabled = true;
            resources.ApplyResources(this.parkingPushbackDirection, "parkingPushbackDirection");
            this.parkingPushbackDirection.Name = "parkingPushbackDirection";
            resources.ApplyResources(this.setParkingPropertiesToFirst, "setParkingPropertiesToFirst");
            this.setParkingPropertiesToFirst.Name = "setParkingPropertiesToFirst";
            this.setParkingPropertiesToFirst.UseVisualStyleBackColor = true;
            this.setParkingPropertiesToFirst.Click += new System.EventHandler(this.setParkingPropertiesToFirst_Click);
            resources.ApplyResources(this.radiusUnits, "radiusUnits");
            this.radiusUnits.Name = "radiusUnits";
            this.groupBox4.Controls.Add(this.addMRUCode);
            this.groupBox4.Controls.Add(this.addAirlineCode);
            this.groupBox4.Controls.Add(this.label14);
            this.groupBox4.Controls.Add(this.mruAirlineList);
            this.groupBox4.Controls.Add(this.label15);
            this.groupBox4.Controls.Add(this.label16);
            this.groupBox4.Controls.Add(this.codes);
            this.groupBox4.Controls.Add(this.airlines);
            resources.ApplyResources(this.groupBox4, "groupBox4");
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.TabStop = false;
            resources.ApplyResources(this.addMRUCode, "addMRUCode");
            this.addMRUCode.Name = "addMRUCode";
            this.addMRUCode.UseVisualStyleBackColor = true;
            this.addMRUCode.Click += new System.EventHandler(this.addMRUCode_Click_1);
            resources.ApplyResources(this.addAirlineCode, "addAirlineCode");
            this.addAirlineCode.Name = "addAirlineCode";
            this.addAirlineCode.UseVisualStyleBackColor = true;
            this.addAirlineCode.Click += new System.EventHandler(this.addAirlineCode_Click_1);
            resources.ApplyResources(this.label14, "label14");
            this.label14.Name = "label14";
            this.mruAirlineList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.mruAirlineList.FormattingEnabled = true;
            resources.ApplyResources(this.mruAirlineList, "mruAirlineList");
            this.mruAirlineList.Name = "mruAirlineList";
            resources.ApplyResources(this.label15, "label15");
            this.label15.Name = "label15";
            resources.ApplyResources(this.label16, "label16");
            this.label16.Name = "label16";
            resources.ApplyResources(this.codes, "codes");
            this.codes.Name = "codes";
            this.tOffsetsGroup.Controls.Add(this.teeOffsetUnits);
            this.tOffsetsGroup.Controls.Add(this.label13);
            this.tOffsetsGroup.Controls.Add(this.label12);
            this.tOffsetsGroup.Controls.Add(this.label11);
            this.tOffsetsGroup.Controls.Add(this.label10);
            this.tOffsetsGroup.Controls.Add(this.t2);
            this.tOffsetsGroup.Controls.Add(this.t3);
            this.tOffsetsGroup.Controls.Add(this.t1);
            this.tOffsetsGroup.Controls.Add(this.t4);
            resources.ApplyResources(this.tOffsetsGroup, "tOffsetsGroup");
            this.tOffsetsGroup.Name = "tOffsetsGroup";
            this.tOffsetsGroup.TabStop = false;
            resources.ApplyResources(this.teeOffsetUnits, "teeOffsetUnits");
            this.teeOffsetUnits.Name = "teeOffsetUnits";
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            this.t2.DecimalPlaces = 2;
            this.t2.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            resources.ApplyResources(this.t2, "t2");
            this.t2.Name = "t2";
            this.t3.DecimalPlaces = 2;
            this.t3.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            resources.ApplyResources(this.t3, "t3");
            this.t3.Name = "t3";
            this.t1.DecimalPlaces = 2;
            this.t1.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            resources.ApplyResources(this.t1, "t1");
            this.t1.Name = "t1";
            this.t4.DecimalPlaces = 2;
            this.t4.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            resources.ApplyResources(this.t4, "t4");
            this.t4.Name = "t4";
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            this.parkingRadius.DecimalPlaces = 2;
            this.parkingRadius.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            resources.ApplyResources(this.parkingRadius, "parkingRadius");
            this.parkingRadius.Maximum = new decimal(new int[] {
            250,
            0,
            0,
            0});
            this.parkingRadius.Name = "parkingRadius";
            this.parkingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.parkingType.FormattingEnabled = true;
            resources.ApplyResources(this.parkingType, "parkingType");
            this.parkingType.Name = "parkingType";
            this.parkingType.SelectedIndexChanged += new System.EventHandler(this.parkingType_SelectedIndexChanged);
            resources.ApplyResources(this.parkingNumberLabel, "parkingNumberLabel");
            this.parkingNumberLabel.Name = "parkingNumberLabel";
            this.parkingName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.parkingName.FormattingEnabled = true;
            resources.ApplyResources(this.parkingName, "parkingName");
            this.parkingName.Name = "parkingName";
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            resources.ApplyResources(this.parkingNumber, "parkingNumber");
            this.parkingNumber.Maximum = new decimal(new int[] {
            3999,
            0,
            0,
            0});
            this.parkingNumber.Name = "parkingNumber";
            this.linkProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.linkProperties.Controls.Add(this.taxipathSurfaceQuery);
            this.linkProperties.Controls.Add(this.taxipathFlatten);
            this.linkProperties.Controls.Add(this.taxipathFlattenLabel);
            this.linkProperties.Controls.Add(this.taxipathSurfaceQueryLabel);
            this.linkProperties.Controls.Add(this.taxipathRunwayID);
            this.linkProperties.Controls.Add(this.setDefaultLinkColor);
            this.linkProperties.Controls.Add(this.linkDisplayColorLabel);
            this.linkProperties.Controls.Add(this.linkDisplayColor);
            this.linkProperties.Controls.Add(this.linkReverseDirection);
            this.linkProperties.Controls.Add(this.linkDirection);
            this.linkProperties.Controls.Add(this.setPathPropertiesToFirst);
            this.linkProperties.Controls.Add(this.taxipathDrawDetail);
            this.linkProperties.Controls.Add(this.taxipathDrawSurface);
            this.linkProperties.Controls.Add(this.linkWidthUnits);
            this.linkProperties.Controls.Add(this.linkRightEdgeGroup);
            this.linkProperties.Controls.Add(this.linkCenterGroup);
            this.linkProperties.Controls.Add(this.linkLeftEdgeGroup);
            this.linkProperties.Controls.Add(this.taxipathRunwayIDLabel);
            this.linkProperties.Controls.Add(this.taxipathWidth);
            this.linkProperties.Controls.Add(this.taxipathTypeLabel);
            this.linkProperties.Controls.Add(this.taxipathSurfaceLabel);
            this.linkProperties.Controls.Add(this.label19);
            this.linkProperties.Controls.Add(this.label20);
            this.linkProperties.Controls.Add(this.taxipathSurface);
            this.linkProperties.Controls.Add(this.taxipathType);
            this.linkProperties.Controls.Add(this.taxipathDesignator);
            resources.ApplyResources(this.linkProperties, "linkProperties");
            this.linkProperties.Name = "linkProperties";
            this.linkProperties.Selected = false;
            this.taxipathSurfaceQuery.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.taxipathSurfaceQuery.FormattingEnabled = true;
            resources.ApplyResources(this.taxipathSurfaceQuery, "taxipathSurfaceQuery");
            this.taxipathSurfaceQuery.Name = "taxipathSurfaceQuery";
            this.taxipathFlatten.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.taxipathFlatten.FormattingEnabled = true;
            resources.ApplyResources(this.taxipathFlatten, "taxipathFlatten");
            this.taxipathFlatten.Name = "taxipathFlatten";
            resources.ApplyResources(this.taxipathFlattenLabel, "taxipathFlattenLabel");
            this.taxipathFlattenLabel.Name = "taxipathFlattenLabel";
            resources.ApplyResources(this.taxipathSurfaceQueryLabel, "taxipathSurfaceQueryLabel");
            this.taxipathSurfaceQueryLabel.Name = "taxipathSurfaceQueryLabel";
            this.taxipathRunwayID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.taxipathRunwayID.FormattingEnabled = true;
            resources.ApplyResources(this.taxipathRunwayID, "taxipathRunwayID");
            this.taxipathRunwayID.Name = "taxipathRunwayID";
            resources.ApplyResources(this.setDefaultLinkColor, "setDefaultLinkColor");
            this.setDefaultLinkColor.Name = "setDefaultLinkColor";
            this.setDefaultLinkColor.UseVisualStyleBackColor = true;
            this.setDefaultLinkColor.Click += new System.EventHandler(this.OnSetDefaultLinkColorClick);
            resources.ApplyResources(this.linkDisplayColorLabel, "linkDisplayColorLabel");
            this.linkDisplayColorLabel.Name = "linkDisplayColorLabel";
            resources.ApplyResources(this.linkDisplayColor, "linkDisplayColor");
            this.linkDisplayColor.Name = "linkDisplayColor";
            this.linkDisplayColor.UseVisualStyleBackColor = true;
            this.linkDisplayColor.Click += new System.EventHandler(this.linkDisplayColor_Click);
            resources.ApplyResources(this.linkReverseDirection, "linkReverseDirection");
            this.linkReverseDirection.Name = "linkReverseDirection";
            this.linkReverseDirection.UseVisualStyleBackColor = true;
            this.linkReverseDirection.Click += new System.EventHandler(this.linkReverseDirection_Click);
            resources.ApplyResources(this.linkDirection, "linkDirection");
            this.linkDirection.Name = "linkDirection";
            resources.ApplyResources(this.setPathPropertiesToFirst, "setPathPropertiesToFirst");
            this.setPathPropertiesToFirst.Name = "setPathPropertiesToFirst";
            this.setPathPropertiesToFirst.UseVisualStyleBackColor = true;
            this.setPathPropertiesToFirst.Click += new System.EventHandler(this.OnSetPathPropertiesToFirstClick);
            resources.ApplyResources(this.taxipathDrawDetail, "taxipathDrawDetail");
            this.taxipathDrawDetail.Name = "taxipathDrawDetail";
            this.taxipathDrawDetail.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.taxipathDrawSurface, "taxipathDrawSurface");
            this.taxipathDrawSurface.Name = "taxipathDrawSurface";
            this.taxipathDrawSurface.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.linkWidthUnits, "linkWidthUnits");
            this.linkWidthUnits.Name = "linkWidthUnits";
            this.linkRightEdgeGroup.Controls.Add(this.taxipathRightEdgeLine);
            this.linkRightEdgeGroup.Controls.Add(this.taxipathRightEdgeLights);
            resources.ApplyResources(this.linkRightEdgeGroup, "linkRightEdgeGroup");
            this.linkRightEdgeGroup.Name = "linkRightEdgeGroup";
            this.linkRightEdgeGroup.TabStop = false;
            this.taxipathRightEdgeLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.taxipathRightEdgeLine.FormattingEnabled = true;
            resources.ApplyResources(this.taxipathRightEdgeLine, "taxipathRightEdgeLine");
            this.taxipathRightEdgeLine.Name = "taxipathRightEdgeLine";
            resources.ApplyResources(this.taxipathRightEdgeLights, "taxipathRightEdgeLights");
            this.taxipathRightEdgeLights.Name = "taxipathRightEdgeLights";
            this.taxipathRightEdgeLights.UseVisualStyleBackColor = true;
            this.linkCenterGroup.Controls.Add(this.taxipathCenterLine);
            this.linkCenterGroup.Controls.Add(this.taxipathCenterLights);
            resources.ApplyResources(this.linkCenterGroup, "linkCenterGroup");
            this.linkCenterGroup.Name = "linkCenterGroup";
            this.linkCenterGroup.TabStop = false;
            resources.ApplyResources(this.taxipathCenterLine, "taxipathCenterLine");
            this.taxipathCenterLine.Name = "taxipathCenterLine";
            this.taxipathCenterLine.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.taxipathCenterLights, "taxipathCenterLights");
            this.taxipathCenterLights.Name = "taxipathCenterLights";
            this.taxipathCenterLights.UseVisualStyleBackColor = true;
            this.linkLeftEdgeGroup.Controls.Add(this.taxipathLeftEdgeLine);
            this.linkLeftEdgeGroup.Controls.Add(this.taxipathLeftEdgeLights);
            resources.ApplyResources(this.linkLeftEdgeGroup, "linkLeftEdgeGroup");
            this.linkLeftEdgeGroup.Name = "linkLeftEdgeGroup";
            this.linkLeftEdgeGroup.TabStop = false;
            this.taxipathLeftEdgeLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.taxipathLeftEdgeLine.FormattingEnabled = true;
            resources.ApplyResources(this.taxipathLeftEdgeLine, "taxipathLeftEdgeLine");
            this.taxipathLeftEdgeLine.Name = "taxipathLeftEdgeLine";
            resources.ApplyResources(this.taxipathLeftEdgeLights, "taxipathLeftEdgeLights");
            this.taxipathLeftEdgeLights.Name = "taxipathLeftEdgeLights";
            this.taxipathLeftEdgeLights.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.taxipathRunwayIDLabel, "taxipathRunwayIDLabel");
            this.taxipathRunwayIDLabel.Name = "taxipathRunwayIDLabel";
            this.taxipathWidth.DecimalPlaces = 2;
            this.taxipathWidth.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            resources.ApplyResources(this.taxipathWidth, "taxipathWidth");
            this.taxipathWidth.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.taxipathWidth.Name = "taxipathWidth";
            this.taxipathWidth.Value = new decimal(new int[] {
            30,
            0,
            0,
            0});
            resources.ApplyResources(this.taxipathTypeLabel, "taxipathTypeLabel");
            this.taxipathTypeLabel.Name = "taxipathTypeLabel";
            resources.ApplyResources(this.taxipathSurfaceLabel, "taxipathSurfaceLabel");
            this.taxipathSurfaceLabel.Name = "taxipathSurfaceLabel";
            resources.ApplyResources(this.label19, "label19");
            this.label19.Name = "label19";
            resources.ApplyResources(this.label20, "label20");
            this.label20.Name = "label20";
            this.taxipathSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.taxipathSurface.FormattingEnabled = true;
            resources.ApplyResources(this.taxipathSurface, "taxipathSurface");
            this.taxipathSurface.Name = "taxipathSurface";
            this.taxipathType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.taxipathType.FormattingEnabled = true;
            resources.ApplyResources(this.taxipathType, "taxipathType");
            this.taxipathType.Name = "taxipathType";
            this.taxipathType.SelectedIndexChanged += new System.EventHandler(this.OnTaxipathTypeSelectedIndexChanged);
            this.taxipathDesignator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.taxipathDesignator.FormattingEnabled = true;
            resources.ApplyResources(this.taxipathDesignator, "taxipathDesignator");
            this.taxipathDesignator.Name = "taxipathDesignator";
            this.startProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.startProperties.Controls.Add(this.label37);
            this.startProperties.Controls.Add(this.label36);
            this.startProperties.Controls.Add(this.label35);
            this.startProperties.Controls.Add(this.startRunwayDesignator);
            this.startProperties.Controls.Add(this.startRunwayNumber);
            this.startProperties.Controls.Add(this.startType);
            resources.ApplyResources(this.startProperties, "startProperties");
            this.startProperties.Name = "startProperties";
            this.startProperties.Selected = false;
            resources.ApplyResources(this.label37, "label37");
            this.label37.Name = "label37";
            resources.ApplyResources(this.label36, "label36");
            this.label36.Name = "label36";
            resources.ApplyResources(this.label35, "label35");
            this.label35.Name = "label35";
            this.startRunwayDesignator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.startRunwayDesignator.FormattingEnabled = true;
            resources.ApplyResources(this.startRunwayDesignator, "startRunwayDesignator");
            this.startRunwayDesignator.Name = "startRunwayDesignator";
            this.startRunwayNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.startRunwayNumber.FormattingEnabled = true;
            resources.ApplyResources(this.startRunwayNumber, "startRunwayNumber");
            this.startRunwayNumber.Name = "startRunwayNumber";
            this.startType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.startType.FormattingEnabled = true;
            resources.ApplyResources(this.startType, "startType");
            this.startType.Name = "startType";
            this.apronProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.apronProperties.Controls.Add(this.apronAltitude);
            this.apronProperties.Controls.Add(this.apronAltitudeLabel);
            this.apronProperties.Controls.Add(this.apronSurfaceQuery);
            this.apronProperties.Controls.Add(this.apronFlatten);
            this.apronProperties.Controls.Add(this.label40);
            this.apronProperties.Controls.Add(this.apronFlattenLabel);
            this.apronProperties.Controls.Add(this.apronVertexCount);
            this.apronProperties.Controls.Add(this.apronSurfaceQueryLabel);
            this.apronProperties.Controls.Add(this.label38);
            this.apronProperties.Controls.Add(this.apronSurface);
            this.apronProperties.Controls.Add(this.apronDrawDetail);
            this.apronProperties.Controls.Add(this.apronDrawSurface);
            resources.ApplyResources(this.apronProperties, "apronProperties");
            this.apronProperties.Name = "apronProperties";
            this.apronProperties.Selected = false;
            this.apronAltitude.AllowNegative = true;
            this.apronAltitude.DigitsInGroup = 0;
            this.apronAltitude.Flags = 0;
            resources.ApplyResources(this.apronAltitude, "apronAltitude");
            this.apronAltitude.MaxDecimalPlaces = 3;
            this.apronAltitude.MaxWholeDigits = 10;
            this.apronAltitude.Name = "apronAltitude";
            this.apronAltitude.Prefix = "";
            this.apronAltitude.RangeMax = 1.7976931348623157E+308D;
            this.apronAltitude.RangeMin = -1.7976931348623157E+308D;
            resources.ApplyResources(this.apronAltitudeLabel, "apronAltitudeLabel");
            this.apronAltitudeLabel.Name = "apronAltitudeLabel";
            this.apronSurfaceQuery.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.apronSurfaceQuery.FormattingEnabled = true;
            resources.ApplyResources(this.apronSurfaceQuery, "apronSurfaceQuery");
            this.apronSurfaceQuery.Name = "apronSurfaceQuery";
            this.apronFlatten.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.apronFlatten.FormattingEnabled = true;
            resources.ApplyResources(this.apronFlatten, "apronFlatten");
            this.apronFlatten.Name = "apronFlatten";
            resources.ApplyResources(this.label40, "label40");
            this.label40.Name = "label40";
            resources.ApplyResources(this.apronFlattenLabel, "apronFlattenLabel");
            this.apronFlattenLabel.Name = "apronFlattenLabel";
            resources.ApplyResources(this.apronVertexCount, "apronVertexCount");
            this.apronVertexCount.Name = "apronVertexCount";
            this.apronVertexCount.ReadOnly = true;
            resources.ApplyResources(this.apronSurfaceQueryLabel, "apronSurfaceQueryLabel");
            this.apronSurfaceQueryLabel.Name = "apronSurfaceQueryLabel";
            resources.ApplyResources(this.label38, "label38");
            this.label38.Name = "label38";
            this.apronSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.apronSurface.FormattingEnabled = true;
            resources.ApplyResources(this.apronSurface, "apronSurface");
            this.apronSurface.Name = "apronSurface";
            resources.ApplyResources(this.apronDrawDetail, "apronDrawDetail");
            this.apronDrawDetail.Name = "apronDrawDetail";
            this.apronDrawDetail.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.apronDrawSurface, "apronDrawSurface");
            this.apronDrawSurface.Name = "apronDrawSurface";
            this.apronDrawSurface.UseVisualStyleBackColor = true;
            this.edgeLightProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.edgeLightProperties.Controls.Add(this.apronEdgeLightsColor);
            this.edgeLightProperties.Controls.Add(this.label171);
            this.edgeLightProperties.Controls.Add(this.label170);
            this.edgeLightProperties.Controls.Add(this.label169);
            this.edgeLightProperties.Controls.Add(this.apronEdgeLightsSeparationUnits);
            this.edgeLightProperties.Controls.Add(this.apronEdgeLightsBrightness);
            this.edgeLightProperties.Controls.Add(this.apronEdgeLightsSeparation);
            this.edgeLightProperties.Controls.Add(this.apronEdgeListsLabel);
            resources.ApplyResources(this.edgeLightProperties, "edgeLightProperties");
            this.edgeLightProperties.Name = "edgeLightProperties";
            this.edgeLightProperties.Selected = false;
            resources.ApplyResources(this.apronEdgeLightsColor, "apronEdgeLightsColor");
            this.apronEdgeLightsColor.Name = "apronEdgeLightsColor";
            this.apronEdgeLightsColor.UseVisualStyleBackColor = true;
            this.apronEdgeLightsColor.Click += new System.EventHandler(this.apronEdgeLightsColor_Click);
            resources.ApplyResources(this.label171, "label171");
            this.label171.Name = "label171";
            resources.ApplyResources(this.label170, "label170");
            this.label170.Name = "label170";
            resources.ApplyResources(this.label169, "label169");
            this.label169.Name = "label169";
            resources.ApplyResources(this.apronEdgeLightsSeparationUnits, "apronEdgeLightsSeparationUnits");
            this.apronEdgeLightsSeparationUnits.Name = "apronEdgeLightsSeparationUnits";
            this.apronEdgeLightsBrightness.DecimalPlaces = 1;
            this.apronEdgeLightsBrightness.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            resources.ApplyResources(this.apronEdgeLightsBrightness, "apronEdgeLightsBrightness");
            this.apronEdgeLightsBrightness.Maximum = new decimal(new int[] {
            100,
            0,
            0,
            65536});
            this.apronEdgeLightsBrightness.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            this.apronEdgeLightsBrightness.Name = "apronEdgeLightsBrightness";
            this.apronEdgeLightsBrightness.Value = new decimal(new int[] {
            10,
            0,
            0,
            65536});
            this.apronEdgeLightsSeparation.DecimalPlaces = 1;
            resources.ApplyResources(this.apronEdgeLightsSeparation, "apronEdgeLightsSeparation");
            this.apronEdgeLightsSeparation.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.apronEdgeLightsSeparation.Minimum = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.apronEdgeLightsSeparation.Name = "apronEdgeLightsSeparation";
            this.apronEdgeLightsSeparation.Value = new decimal(new int[] {
            200,
            0,
            0,
            0});
            this.apronEdgeListsLabel.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this.apronEdgeListsLabel, "apronEdgeListsLabel");
            this.apronEdgeListsLabel.ForeColor = System.Drawing.Color.Red;
            this.apronEdgeListsLabel.Name = "apronEdgeListsLabel";
            this.apronEdgeListsLabel.ReadOnly = true;
            this.fenceProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.fenceProperties.Controls.Add(this.fenceVertexCount);
            this.fenceProperties.Controls.Add(this.label39);
            this.fenceProperties.Controls.Add(this.boundaryFenceGuid);
            this.fenceProperties.Controls.Add(this.blastFenceGuid);
            this.fenceProperties.Controls.Add(this.fenceTypeBoundary);
            this.fenceProperties.Controls.Add(this.fenceTypeBlast);
            this.fenceProperties.Controls.Add(this.boundaryFenceName);
            this.fenceProperties.Controls.Add(this.blastFenceName);
            resources.ApplyResources(this.fenceProperties, "fenceProperties");
            this.fenceProperties.Name = "fenceProperties";
            this.fenceProperties.Selected = false;
            resources.ApplyResources(this.fenceVertexCount, "fenceVertexCount");
            this.fenceVertexCount.Name = "fenceVertexCount";
            this.fenceVertexCount.ReadOnly = true;
            resources.ApplyResources(this.label39, "label39");
            this.label39.Name = "label39";
            resources.ApplyResources(this.boundaryFenceGuid, "boundaryFenceGuid");
            this.boundaryFenceGuid.Name = "boundaryFenceGuid";
            this.boundaryFenceGuid.ReadOnly = true;
            resources.ApplyResources(this.blastFenceGuid, "blastFenceGuid");
            this.blastFenceGuid.Name = "blastFenceGuid";
            this.blastFenceGuid.ReadOnly = true;
            resources.ApplyResources(this.fenceTypeBoundary, "fenceTypeBoundary");
            this.fenceTypeBoundary.Name = "fenceTypeBoundary";
            this.fenceTypeBoundary.TabStop = true;
            this.fenceTypeBoundary.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.fenceTypeBlast, "fenceTypeBlast");
            this.fenceTypeBlast.Name = "fenceTypeBlast";
            this.fenceTypeBlast.TabStop = true;
            this.fenceTypeBlast.UseVisualStyleBackColor = true;
            this.boundaryFenceName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.boundaryFenceName.FormattingEnabled = true;
            resources.ApplyResources(this.boundaryFenceName, "boundaryFenceName");
            this.boundaryFenceName.Name = "boundaryFenceName";
            this.boundaryFenceName.SelectedIndexChanged += new System.EventHandler(this.boundaryFenceName_SelectedIndexChanged);
            this.blastFenceName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.blastFenceName.FormattingEnabled = true;
            resources.ApplyResources(this.blastFenceName, "blastFenceName");
            this.blastFenceName.Name = "blastFenceName";
            this.blastFenceName.SelectedIndexChanged += new System.EventHandler(this.blastFenceName_SelectedIndexChanged);
            this.ndbProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ndbProperties.Controls.Add(this.ndbDistanceFromStock);
            this.ndbProperties.Controls.Add(this.ndbRegion);
            this.ndbProperties.Controls.Add(this.ndbIdent);
            this.ndbProperties.Controls.Add(this.ndbRangeUnits);
            this.ndbProperties.Controls.Add(this.label47);
            this.ndbProperties.Controls.Add(this.ndbName);
            this.ndbProperties.Controls.Add(this.label46);
            this.ndbProperties.Controls.Add(this.label45);
            this.ndbProperties.Controls.Add(this.label44);
            this.ndbProperties.Controls.Add(this.ndbMagVar);
            this.ndbProperties.Controls.Add(this.label43);
            this.ndbProperties.Controls.Add(this.ndbRange);
            this.ndbProperties.Controls.Add(this.label42);
            this.ndbProperties.Controls.Add(this.ndbFrequency);
            this.ndbProperties.Controls.Add(this.label41);
            this.ndbProperties.Controls.Add(this.ndbType);
            resources.ApplyResources(this.ndbProperties, "ndbProperties");
            this.ndbProperties.Name = "ndbProperties";
            this.ndbProperties.Selected = false;
            resources.ApplyResources(this.ndbDistanceFromStock, "ndbDistanceFromStock");
            this.ndbDistanceFromStock.Name = "ndbDistanceFromStock";
            this.ndbDistanceFromStock.ReadOnly = true;
            this.ndbRegion.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.ndbRegion.Flags = 0;
            this.ndbRegion.InvalidChars = new char[] {
        '%',
        '\'',
        '*',
        '"',
        '+',
        '?',
        '>',
        '<',
        ':',
        '\\'};
            resources.ApplyResources(this.ndbRegion, "ndbRegion");
            this.ndbRegion.Name = "ndbRegion";
            this.ndbIdent.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.ndbIdent.Flags = 0;
            this.ndbIdent.InvalidChars = new char[] {
        '%',
        '\'',
        '*',
        '"',
        '+',
        '?',
        '>',
        '<',
        ':',
        '\\'};
            resources.ApplyResources(this.ndbIdent, "ndbIdent");
            this.ndbIdent.Name = "ndbIdent";
            resources.ApplyResources(this.ndbRangeUnits, "ndbRangeUnits");
            this.ndbRangeUnits.Name = "ndbRangeUnits";
            resources.ApplyResources(this.label47, "label47");
            this.label47.Name = "label47";
            this.ndbName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            resources.ApplyResources(this.ndbName, "ndbName");
            this.ndbName.Name = "ndbName";
            resources.ApplyResources(this.label46, "label46");
            this.label46.Name = "label46";
            resources.ApplyResources(this.label45, "label45");
            this.label45.Name = "label45";
            resources.ApplyResources(this.label44, "label44");
            this.label44.Name = "label44";
            this.ndbMagVar.DecimalPlaces = 2;
            this.ndbMagVar.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            resources.ApplyResources(this.ndbMagVar, "ndbMagVar");
            this.ndbMagVar.Maximum = new decimal(new int[] {
            180,
            0,
            0,
            0});
            this.ndbMagVar.Minimum = new decimal(new int[] {
            180,
            0,
            0,
            -2147483648});
            this.ndbMagVar.Name = "ndbMagVar";
            resources.ApplyResources(this.label43, "label43");
            this.label43.Name = "label43";
            this.ndbRange.DecimalPlaces = 1;
            this.ndbRange.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            resources.ApplyResources(this.ndbRange, "ndbRange");
            this.ndbRange.Name = "ndbRange";
            resources.ApplyResources(this.label42, "label42");
            this.label42.Name = "label42";
            this.ndbFrequency.DecimalPlaces = 1;
            this.ndbFrequency.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            resources.ApplyResources(this.ndbFrequency, "ndbFrequency");
            this.ndbFrequency.Maximum = new decimal(new int[] {
            17370,
            0,
            0,
            65536});
            this.ndbFrequency.Name = "ndbFrequency";
            resources.ApplyResources(this.label41, "label41");
            this.label41.Name = "label41";
            this.ndbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ndbType.FormattingEnabled = true;
            resources.ApplyResources(this.ndbType, "ndbType");
            this.ndbType.Name = "ndbType";
            this.runwayProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.runwayProperties.Controls.Add(this.groupBox9);
            this.runwayProperties.Controls.Add(this.groupBox8);
            this.runwayProperties.Controls.Add(this.groupBox7);
            resources.ApplyResources(this.runwayProperties, "runwayProperties");
            this.runwayProperties.Name = "runwayProperties";
            this.runwayProperties.Selected = false;
            this.groupBox9.Controls.Add(this.runwaySurfaceTransparent);
            this.groupBox9.Controls.Add(this.runwayLengthUnits);
            this.groupBox9.Controls.Add(this.runwayWidthUnits);
            this.groupBox9.Controls.Add(this.label54);
            this.groupBox9.Controls.Add(this.label53);
            this.groupBox9.Controls.Add(this.label52);
            this.groupBox9.Controls.Add(this.runwayLength);
            this.groupBox9.Controls.Add(this.runwayWidth);
            this.groupBox9.Controls.Add(this.runwaySurface);
            resources.ApplyResources(this.groupBox9, "groupBox9");
            this.groupBox9.Name = "groupBox9";
            this.groupBox9.TabStop = false;
            resources.ApplyResources(this.runwaySurfaceTransparent, "runwaySurfaceTransparent");
            this.runwaySurfaceTransparent.Name = "runwaySurfaceTransparent";
            this.runwaySurfaceTransparent.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.runwayLengthUnits, "runwayLengthUnits");
            this.runwayLengthUnits.Name = "runwayLengthUnits";
            resources.ApplyResources(this.runwayWidthUnits, "runwayWidthUnits");
            this.runwayWidthUnits.Name = "runwayWidthUnits";
            resources.ApplyResources(this.label54, "label54");
            this.label54.Name = "label54";
            resources.ApplyResources(this.label53, "label53");
            this.label53.Name = "label53";
            resources.ApplyResources(this.label52, "label52");
            this.label52.Name = "label52";
            this.runwayLength.DecimalPlaces = 1;
            this.runwayLength.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            resources.ApplyResources(this.runwayLength, "runwayLength");
            this.runwayLength.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
            this.runwayLength.Name = "runwayLength";
            this.runwayWidth.DecimalPlaces = 1;
            this.runwayWidth.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            resources.ApplyResources(this.runwayWidth, "runwayWidth");
            this.runwayWidth.Maximum = new decimal(new int[] {
            3000,
            0,
            0,
            0});
            this.runwayWidth.Name = "runwayWidth";
            this.runwayWidth.ValueChanged += new System.EventHandler(this.runwayWidth_ValueChanged);
            this.runwaySurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.runwaySurface.FormattingEnabled = true;
            resources.ApplyResources(this.runwaySurface, "runwaySurface");
            this.runwaySurface.Name = "runwaySurface";
            this.runwaySurface.SelectedIndexChanged += new System.EventHandler(this.runwaySurface_SelectedIndexChanged);
            this.groupBox8.Controls.Add(this.label49);
            this.groupBox8.Controls.Add(this.label48);
            this.groupBox8.Controls.Add(this.runwayPrimaryDesignator);
            this.groupBox8.Controls.Add(this.runwayPrimaryNumber);
            resources.ApplyResources(this.groupBox8, "groupBox8");
            this.groupBox8.Name = "groupBox8";
            this.groupBox8.TabStop = false;
            resources.ApplyResources(this.label49, "label49");
            this.label49.Name = "label49";
            resources.ApplyResources(this.label48, "label48");
            this.label48.Name = "label48";
            this.runwayPrimaryDesignator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.runwayPrimaryDesignator.FormattingEnabled = true;
            resources.ApplyResources(this.runwayPrimaryDesignator, "runwayPrimaryDesignator");
            this.runwayPrimaryDesignator.Name = "runwayPrimaryDesignator";
            this.runwayPrimaryDesignator.SelectedIndexChanged += new System.EventHandler(this.runwayPrimaryDesignator_SelectedIndexChanged);
            this.runwayPrimaryNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.runwayPrimaryNumber.FormattingEnabled = true;
            resources.ApplyResources(this.runwayPrimaryNumber, "runwayPrimaryNumber");
            this.runwayPrimaryNumber.Name = "runwayPrimaryNumber";
            this.runwayPrimaryNumber.SelectedIndexChanged += new System.EventHandler(this.runwayPrimaryNumber_SelectedIndexChanged);
            this.groupBox7.Controls.Add(this.label50);
            this.groupBox7.Controls.Add(this.label51);
            this.groupBox7.Controls.Add(this.runwaySecondaryDesignator);
            this.groupBox7.Controls.Add(this.runwaySecondaryNumber);
            resources.ApplyResources(this.groupBox7, "groupBox7");
            this.groupBox7.Name = "groupBox7";
            this.groupBox7.TabStop = false;
            resources.ApplyResources(this.label50, "label50");
            this.label50.Name = "label50";
            resources.ApplyResources(this.label51, "label51");
            this.label51.Name = "label51";
            this.runwaySecondaryDesignator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.runwaySecondaryDesignator, "runwaySecondaryDesignator");
            this.runwaySecondaryDesignator.FormattingEnabled = true;
            this.runwaySecondaryDesignator.Name = "runwaySecondaryDesignator";
            this.runwaySecondaryNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.runwaySecondaryNumber, "runwaySecondaryNumber");
            this.runwaySecondaryNumber.FormattingEnabled = true;
            this.runwaySecondaryNumber.Name = "runwaySecondaryNumber";
            this.excludeProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.excludeProperties.Controls.Add(this.excludeExtrusionBridges);
            this.excludeProperties.Controls.Add(this.excludeSize);
            this.excludeProperties.Controls.Add(this.excludeWindsocks);
            this.excludeProperties.Controls.Add(this.excludeTriggers);
            this.excludeProperties.Controls.Add(this.excludeTaxisigns);
            this.excludeProperties.Controls.Add(this.excludeLibraryObjects);
            this.excludeProperties.Controls.Add(this.excludeGNB);
            this.excludeProperties.Controls.Add(this.excludeEffects);
            this.excludeProperties.Controls.Add(this.excludeBeacons);
            this.excludeProperties.Controls.Add(this.excludeAll);
            resources.ApplyResources(this.excludeProperties, "excludeProperties");
            this.excludeProperties.Name = "excludeProperties";
            this.excludeProperties.Selected = false;
            resources.ApplyResources(this.excludeExtrusionBridges, "excludeExtrusionBridges");
            this.excludeExtrusionBridges.Name = "excludeExtrusionBridges";
            this.excludeExtrusionBridges.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.excludeSize, "excludeSize");
            this.excludeSize.Name = "excludeSize";
            this.excludeSize.ReadOnly = true;
            resources.ApplyResources(this.excludeWindsocks, "excludeWindsocks");
            this.excludeWindsocks.Name = "excludeWindsocks";
            this.excludeWindsocks.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.excludeTriggers, "excludeTriggers");
            this.excludeTriggers.Name = "excludeTriggers";
            this.excludeTriggers.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.excludeTaxisigns, "excludeTaxisigns");
            this.excludeTaxisigns.Name = "excludeTaxisigns";
            this.excludeTaxisigns.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.excludeLibraryObjects, "excludeLibraryObjects");
            this.excludeLibraryObjects.Name = "excludeLibraryObjects";
            this.excludeLibraryObjects.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.excludeGNB, "excludeGNB");
            this.excludeGNB.Name = "excludeGNB";
            this.excludeGNB.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.excludeEffects, "excludeEffects");
            this.excludeEffects.Name = "excludeEffects";
            this.excludeEffects.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.excludeBeacons, "excludeBeacons");
            this.excludeBeacons.Name = "excludeBeacons";
            this.excludeBeacons.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.excludeAll, "excludeAll");
            this.excludeAll.Name = "excludeAll";
            this.excludeAll.UseVisualStyleBackColor = true;
            this.excludeAll.CheckedChanged += new System.EventHandler(this.excludeAll_CheckedChanged);
            this.helipadProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.helipadProperties.Controls.Add(this.label77);
            this.helipadProperties.Controls.Add(this.helipadType);
            this.helipadProperties.Controls.Add(this.helipadLengthUnits);
            this.helipadProperties.Controls.Add(this.helipadWidthUnits);
            this.helipadProperties.Controls.Add(this.label76);
            this.helipadProperties.Controls.Add(this.label73);
            this.helipadProperties.Controls.Add(this.label72);
            this.helipadProperties.Controls.Add(this.helipadLength);
            this.helipadProperties.Controls.Add(this.helipadWidth);
            this.helipadProperties.Controls.Add(this.helipadClosed);
            this.helipadProperties.Controls.Add(this.helipadTransparent);
            this.helipadProperties.Controls.Add(this.helipadSurface);
            resources.ApplyResources(this.helipadProperties, "helipadProperties");
            this.helipadProperties.Name = "helipadProperties";
            this.helipadProperties.Selected = false;
            resources.ApplyResources(this.label77, "label77");
            this.label77.Name = "label77";
            this.helipadType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helipadType.FormattingEnabled = true;
            resources.ApplyResources(this.helipadType, "helipadType");
            this.helipadType.Name = "helipadType";
            resources.ApplyResources(this.helipadLengthUnits, "helipadLengthUnits");
            this.helipadLengthUnits.Name = "helipadLengthUnits";
            resources.ApplyResources(this.helipadWidthUnits, "helipadWidthUnits");
            this.helipadWidthUnits.Name = "helipadWidthUnits";
            resources.ApplyResources(this.label76, "label76");
            this.label76.Name = "label76";
            resources.ApplyResources(this.label73, "label73");
            this.label73.Name = "label73";
            resources.ApplyResources(this.label72, "label72");
            this.label72.Name = "label72";
            this.helipadLength.DecimalPlaces = 1;
            this.helipadLength.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            resources.ApplyResources(this.helipadLength, "helipadLength");
            this.helipadLength.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.helipadLength.Name = "helipadLength";
            this.helipadLength.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.helipadWidth.DecimalPlaces = 1;
            this.helipadWidth.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            resources.ApplyResources(this.helipadWidth, "helipadWidth");
            this.helipadWidth.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.helipadWidth.Name = "helipadWidth";
            this.helipadWidth.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            resources.ApplyResources(this.helipadClosed, "helipadClosed");
            this.helipadClosed.Name = "helipadClosed";
            this.helipadClosed.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.helipadTransparent, "helipadTransparent");
            this.helipadTransparent.Name = "helipadTransparent";
            this.helipadTransparent.UseVisualStyleBackColor = true;
            this.helipadSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helipadSurface.FormattingEnabled = true;
            resources.ApplyResources(this.helipadSurface, "helipadSurface");
            this.helipadSurface.Name = "helipadSurface";
            this.jetwayProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.jetwayProperties.Controls.Add(this.label117);
            this.jetwayProperties.Controls.Add(this.jetwayImageComplexity);
            this.jetwayProperties.Controls.Add(this.label116);
            this.jetwayProperties.Controls.Add(this.jetwayScale);
            this.jetwayProperties.Controls.Add(this.label115);
            this.jetwayProperties.Controls.Add(this.jetwayGUID);
            this.jetwayProperties.Controls.Add(this.label108);
            this.jetwayProperties.Controls.Add(this.jetwayGateNumber);
            this.jetwayProperties.Controls.Add(this.label98);
            this.jetwayProperties.Controls.Add(this.jetwayGateName);
            resources.ApplyResources(this.jetwayProperties, "jetwayProperties");
            this.jetwayProperties.Name = "jetwayProperties";
            this.jetwayProperties.Selected = false;
            resources.ApplyResources(this.label117, "label117");
            this.label117.Name = "label117";
            this.jetwayImageComplexity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.jetwayImageComplexity.FormattingEnabled = true;
            resources.ApplyResources(this.jetwayImageComplexity, "jetwayImageComplexity");
            this.jetwayImageComplexity.Name = "jetwayImageComplexity";
            resources.ApplyResources(this.label116, "label116");
            this.label116.Name = "label116";
            this.jetwayScale.DecimalPlaces = 2;
            this.jetwayScale.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            resources.ApplyResources(this.jetwayScale, "jetwayScale");
            this.jetwayScale.Maximum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.jetwayScale.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            this.jetwayScale.Name = "jetwayScale";
            this.jetwayScale.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            resources.ApplyResources(this.label115, "label115");
            this.label115.Name = "label115";
            resources.ApplyResources(this.jetwayGUID, "jetwayGUID");
            this.jetwayGUID.Name = "jetwayGUID";
            this.jetwayGUID.ReadOnly = true;
            resources.ApplyResources(this.label108, "label108");
            this.label108.Name = "label108";
            resources.ApplyResources(this.jetwayGateNumber, "jetwayGateNumber");
            this.jetwayGateNumber.Name = "jetwayGateNumber";
            this.jetwayGateNumber.ReadOnly = true;
            resources.ApplyResources(this.label98, "label98");
            this.label98.Name = "label98";
            resources.ApplyResources(this.jetwayGateName, "jetwayGateName");
            this.jetwayGateName.Name = "jetwayGateName";
            this.jetwayGateName.ReadOnly = true;
            this.taxipointProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.taxipointProperties.Controls.Add(this.taxipointPathList);
            this.taxipointProperties.Controls.Add(this.label107);
            this.taxipointProperties.Controls.Add(this.label106);
            this.taxipointProperties.Controls.Add(this.label97);
            this.taxipointProperties.Controls.Add(this.label96);
            this.taxipointProperties.Controls.Add(this.taxipointIndex);
            this.taxipointProperties.Controls.Add(this.taxipointOrientation);
            this.taxipointProperties.Controls.Add(this.taxipointType);
            resources.ApplyResources(this.taxipointProperties, "taxipointProperties");
            this.taxipointProperties.Name = "taxipointProperties";
            this.taxipointProperties.Selected = false;
            this.taxipointPathList.BackColor = System.Drawing.SystemColors.Control;
            this.taxipointPathList.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this.taxipointPathList, "taxipointPathList");
            this.taxipointPathList.FormattingEnabled = true;
            this.taxipointPathList.Name = "taxipointPathList";
            resources.ApplyResources(this.label107, "label107");
            this.label107.Name = "label107";
            resources.ApplyResources(this.label106, "label106");
            this.label106.Name = "label106";
            resources.ApplyResources(this.label97, "label97");
            this.label97.Name = "label97";
            resources.ApplyResources(this.label96, "label96");
        }
    }
}
