namespace WelnoVex.AirportDesignEditor
{
partial class SYRITIACommonPropertiesDialog
{    
	private void InitializeComponentPart5()
    {
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SYRITIACommonPropertiesDialog));
        imageProperties.Controls.Add(this.imageQuality);
        imageProperties.Controls.Add(this.imagePicture);
        imageProperties.Controls.Add(this.imageHeightUnits);
        imageProperties.Controls.Add(this.label99);
        imageProperties.Controls.Add(this.imageHeight);
        imageProperties.Controls.Add(this.imageWidthUnits);
        imageProperties.Controls.Add(this.label79);
        imageProperties.Controls.Add(this.imageWidth);
        imageProperties.Controls.Add(this.imagePreserveAspectRatio);
        imageProperties.Controls.Add(this.label78);
        imageProperties.Controls.Add(this.imageFilename);
        imageProperties.Controls.Add(this.imageGetFilename);
        resources.ApplyResources(this.imageProperties, "imageProperties");
        this.imageProperties.Name = "imageProperties";
        this.imageProperties.Selected = false;
        resources.ApplyResources(this.imageAspectRatioLabel, "imageAspectRatioLabel");
        this.imageAspectRatioLabel.Name = "imageAspectRatioLabel";
        resources.ApplyResources(this.label193, "label193");
        this.label193.Name = "label193";
        resources.ApplyResources(this.imageQuality, "imageQuality");
        this.imageQuality.Minimum = new decimal(new int[] {
        1,
        0,
        0,
        0});
        this.imageQuality.Name = "imageQuality";
        this.imageQuality.Value = new decimal(new int[] {
        100,
        0,
        0,
        0});
        this.imagePicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
        resources.ApplyResources(this.imagePicture, "imagePicture");
        this.imagePicture.Name = "imagePicture";
        this.imagePicture.TabStop = false;
        resources.ApplyResources(this.imageHeightUnits, "imageHeightUnits");
        this.imageHeightUnits.Name = "imageHeightUnits";
        resources.ApplyResources(this.label99, "label99");
        this.label99.Name = "label99";
        this.imageHeight.DecimalPlaces = 1;
        this.imageHeight.Increment = new decimal(new int[] {
        1,
        0,
        0,
        65536});
        resources.ApplyResources(this.imageHeight, "imageHeight");
        this.imageHeight.Maximum = new decimal(new int[] {
        1000000,
        0,
        0,
        0});
        this.imageHeight.Minimum = new decimal(new int[] {
        1,
        0,
        0,
        0});
        this.imageHeight.Name = "imageHeight";
        this.imageHeight.Value = new decimal(new int[] {
        1,
        0,
        0,
        0});
        this.imageHeight.ValueChanged += new System.EventHandler(this.imageHeight_ValueChanged);
        resources.ApplyResources(this.imageWidthUnits, "imageWidthUnits");
        this.imageWidthUnits.Name = "imageWidthUnits";
        resources.ApplyResources(this.label79, "label79");
        this.label79.Name = "label79";
        this.imageWidth.DecimalPlaces = 1;
        this.imageWidth.Increment = new decimal(new int[] {
        1,
        0,
        0,
        65536});
        resources.ApplyResources(this.imageWidth, "imageWidth");
        this.imageWidth.Maximum = new decimal(new int[] {
        1000000,
        0,
        0,
        0});
        this.imageWidth.Minimum = new decimal(new int[] {
        1,
        0,
        0,
        0});
        this.imageWidth.Name = "imageWidth";
        this.imageWidth.Value = new decimal(new int[] {
        1,
        0,
        0,
        0});
        this.imageWidth.ValueChanged += new System.EventHandler(this.imageWidth_ValueChanged);
        resources.ApplyResources(this.imagePreserveAspectRatio, "imagePreserveAspectRatio");
        this.imagePreserveAspectRatio.Name = "imagePreserveAspectRatio";
        this.imagePreserveAspectRatio.UseVisualStyleBackColor = true;
        this.imagePreserveAspectRatio.CheckedChanged += new System.EventHandler(this.ImagePreserveAspectRatioCheckedChanged);
        resources.ApplyResources(this.label78, "label78");
        this.label78.Name = "label78";
        resources.ApplyResources(this.imageFilename, "imageFilename");
        this.imageFilename.Name = "imageFilename";
        this.imageFilename.ReadOnly = true;
        resources.ApplyResources(this.imageGetFilename, "imageGetFilename");
        this.imageGetFilename.Name = "imageGetFilename";
        this.imageGetFilename.UseVisualStyleBackColor = true;
        this.imageGetFilename.Click += new System.EventHandler(this.OnImageGetFilenameClick);

		this.guideProperties.Controls.Add(this.guidelineDrawEndBars);
		this.guideProperties.Controls.Add(this.guideDesignMode);
		this.guideProperties.Controls.Add(this.guideWidthUnits);
		this.guideProperties.Controls.Add(this.label132);
		this.guideProperties.Controls.Add(this.guideWidth);
		this.guideProperties.Controls.Add(this.guideLengthUnits);
		this.guideProperties.Controls.Add(this.guideColor);
		this.guideProperties.Controls.Add(this.label118);
		this.guideProperties.Controls.Add(this.guideLength);
		resources.ApplyResources(this.guideProperties, "guideProperties");
		this.guideProperties.Name = "guideProperties";
		this.guideProperties.Selected = false;
		// 
		// guidelineDrawEndBars
		// 
		resources.ApplyResources(this.guidelineDrawEndBars, "guidelineDrawEndBars");
		this.guidelineDrawEndBars.Checked = true;
		this.guidelineDrawEndBars.CheckState = System.Windows.Forms.CheckState.Checked;
		this.guidelineDrawEndBars.Name = "guidelineDrawEndBars";
		this.guidelineDrawEndBars.UseVisualStyleBackColor = true;
		// 
		// guideDesignMode
		// 
		resources.ApplyResources(this.guideDesignMode, "guideDesignMode");
		this.guideDesignMode.Name = "guideDesignMode";
		// 
		// guideWidthUnits
		// 
		resources.ApplyResources(this.guideWidthUnits, "guideWidthUnits");
		this.guideWidthUnits.Name = "guideWidthUnits";
		// 
		// label132
		// 
		resources.ApplyResources(this.label132, "label132");
		this.label132.Name = "label132";
		// 
		// guideWidth
		// 
		this.guideWidth.DecimalPlaces = 2;
		this.guideWidth.Increment = new decimal(new int[] {
			1,
			0,
			0,
			65536});
		resources.ApplyResources(this.guideWidth, "guideWidth");
		this.guideWidth.Maximum = new decimal(new int[] {
			999999999,
			0,
			0,
			0});
		this.guideWidth.Name = "guideWidth";
		// 
		// guideLengthUnits
		// 
		resources.ApplyResources(this.guideLengthUnits, "guideLengthUnits");
		this.guideLengthUnits.Name = "guideLengthUnits";
		// 
		// guideColor
		// 
		resources.ApplyResources(this.guideColor, "guideColor");
		this.guideColor.Name = "guideColor";
		this.guideColor.UseVisualStyleBackColor = true;
		this.guideColor.Click += new System.EventHandler(this.guideColor_Click);
		// 
		// label118
		// 
		resources.ApplyResources(this.label118, "label118");
		this.label118.Name = "label118";
		// 
		// guideLength
		// 
		this.guideLength.DecimalPlaces = 1;
		this.guideLength.Increment = new decimal(new int[] {
			1,
			0,
			0,
			65536});
		resources.ApplyResources(this.guideLength, "guideLength");
		this.guideLength.Maximum = new decimal(new int[] {
			999999999,
			0,
			0,
			0});
		this.guideLength.Minimum = new decimal(new int[] {
			25,
			0,
			0,
			65536});
		this.guideLength.Name = "guideLength";
		this.guideLength.Value = new decimal(new int[] {
			25,
			0,
			0,
			65536});

		this.markerProperties.Controls.Add(this.label120);
		this.markerProperties.Controls.Add(this.label119);
		this.markerProperties.Controls.Add(this.markerIdent);
		this.markerProperties.Controls.Add(this.markerType);
		resources.ApplyResources(this.markerProperties, "markerProperties");
		this.markerProperties.Name = "markerProperties";
		this.markerProperties.Selected = false;
		// 
		// label120
		// 
		resources.ApplyResources(this.label120, "label120");
		this.label120.Name = "label120";
		// 
		// label119
		// 
		resources.ApplyResources(this.label119, "label119");
		this.label119.Name = "label119";
		// 
		// markerIdent
		// 
		resources.ApplyResources(this.markerIdent, "markerIdent");
		this.markerIdent.Name = "markerIdent";
		// 
		// markerType
		// 
		this.markerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		this.markerType.FormattingEnabled = true;
		resources.ApplyResources(this.markerType, "markerType");
		this.markerType.Name = "markerType";

		libraryObjectProperties.Controls.Add(this.replaceLibObjButton);
		libraryObjectProperties.Controls.Add(this.label17);
		libraryObjectProperties.Controls.Add(this.libraryObjectImageComplexity);
		libraryObjectProperties.Controls.Add(this.libObjFlagsGroup);
		libraryObjectProperties.Controls.Add(this.label112);
		libraryObjectProperties.Controls.Add(this.libraryObjectName);
		libraryObjectProperties.Controls.Add(this.libraryObjectGetImage);
		libraryObjectProperties.Controls.Add(this.label127);
		libraryObjectProperties.Controls.Add(this.bankLabel);
		libraryObjectProperties.Controls.Add(this.libraryObjectAltitudeIsAgl);
		libraryObjectProperties.Controls.Add(this.libraryObjectSize);
		libraryObjectProperties.Controls.Add(this.libraryObjectBank);
		libraryObjectProperties.Controls.Add(this.label114);
		libraryObjectProperties.Controls.Add(this.label1);
		libraryObjectProperties.Controls.Add(this.libraryObjectGuid);
		libraryObjectProperties.Controls.Add(this.libraryObjectPitch);
		libraryObjectProperties.Controls.Add(this.libraryObjectImage);
		libraryObjectProperties.Controls.Add(this.label18);
		libraryObjectProperties.Controls.Add(this.libraryObjectScale);
		resources.ApplyResources(this.libraryObjectProperties, "libraryObjectProperties");
		this.libraryObjectProperties.Name = "libraryObjectProperties";
		this.libraryObjectProperties.Selected = false;
		// 
		// replaceLibObjButton
		// 
		resources.ApplyResources(this.replaceLibObjButton, "replaceLibObjButton");
		this.replaceLibObjButton.Name = "replaceLibObjButton";
		this.replaceLibObjButton.UseVisualStyleBackColor = true;
		this.replaceLibObjButton.Click += new System.EventHandler(this.OnChangeGuidButtonClick);
		// 
		// label17
		// 
		resources.ApplyResources(this.label17, "label17");
		this.label17.Name = "label17";
		// 
		// libraryObjectImageComplexity
		// 
		this.libraryObjectImageComplexity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		this.libraryObjectImageComplexity.FormattingEnabled = true;
		resources.ApplyResources(this.libraryObjectImageComplexity, "libraryObjectImageComplexity");
		this.libraryObjectImageComplexity.Name = "libraryObjectImageComplexity";
		// 
		// libObjFlagsGroup
		// 
		this.libObjFlagsGroup.Controls.Add(this.libObjNoShadowCheckBox);
		this.libObjFlagsGroup.Controls.Add(this.libObjNoFogCheckBox);
		this.libObjFlagsGroup.Controls.Add(this.libObjNoCrashDetectCheckBox);
		this.libObjFlagsGroup.Controls.Add(this.libObjNoAutogenSuppressCheckBox);
		resources.ApplyResources(this.libObjFlagsGroup, "libObjFlagsGroup");
		this.libObjFlagsGroup.Name = "libObjFlagsGroup";
		this.libObjFlagsGroup.TabStop = false;
		// 
		// libObjNoShadowCheckBox
		// 
		resources.ApplyResources(this.libObjNoShadowCheckBox, "libObjNoShadowCheckBox");
		this.libObjNoShadowCheckBox.Name = "libObjNoShadowCheckBox";
		this.libObjNoShadowCheckBox.UseVisualStyleBackColor = true;
		// 
		// libObjNoFogCheckBox
		// 
		resources.ApplyResources(this.libObjNoFogCheckBox, "libObjNoFogCheckBox");
		this.libObjNoFogCheckBox.Name = "libObjNoFogCheckBox";
		this.libObjNoFogCheckBox.UseVisualStyleBackColor = true;
		// 
		// libObjNoCrashDetectCheckBox
		// 
		resources.ApplyResources(this.libObjNoCrashDetectCheckBox, "libObjNoCrashDetectCheckBox");
		this.libObjNoCrashDetectCheckBox.Name = "libObjNoCrashDetectCheckBox";
		this.libObjNoCrashDetectCheckBox.UseVisualStyleBackColor = true;
		// 
		// libObjNoAutogenSuppressCheckBox
		// 
		resources.ApplyResources(this.libObjNoAutogenSuppressCheckBox, "libObjNoAutogenSuppressCheckBox");
		this.libObjNoAutogenSuppressCheckBox.Name = "libObjNoAutogenSuppressCheckBox";
		this.libObjNoAutogenSuppressCheckBox.UseVisualStyleBackColor = true;
		// 
		// label112
		// 
		resources.ApplyResources(this.label112, "label112");
		this.label112.Name = "label112";
		// 
		// libraryObjectName
		// 
		this.libraryObjectName.BackColor = System.Drawing.SystemColors.Info;
		resources.ApplyResources(this.libraryObjectName, "libraryObjectName");
		this.libraryObjectName.Name = "libraryObjectName";
		this.libraryObjectName.ReadOnly = true;
		// 
		// libraryObjectGetImage
		// 
		resources.ApplyResources(this.libraryObjectGetImage, "libraryObjectGetImage");
		this.libraryObjectGetImage.Name = "libraryObjectGetImage";
		toolTip1.SetToolTip(this.libraryObjectGetImage, resources.GetString("libraryObjectGetImage.ToolTip"));
		this.libraryObjectGetImage.UseVisualStyleBackColor = true;
		this.libraryObjectGetImage.Click += new System.EventHandler(this.libraryObjectGetImage_Click);
		// 
		// label127
		// 
		resources.ApplyResources(this.label127, "label127");
		this.label127.Name = "label127";
		// 
		// bankLabel
		// 
		resources.ApplyResources(this.bankLabel, "bankLabel");
		this.bankLabel.Name = "bankLabel";
		// 
		// libraryObjectAltitudeIsAgl
		// 
		resources.ApplyResources(this.libraryObjectAltitudeIsAgl, "libraryObjectAltitudeIsAgl");
		this.libraryObjectAltitudeIsAgl.Name = "libraryObjectAltitudeIsAgl";
		this.libraryObjectAltitudeIsAgl.UseVisualStyleBackColor = true;
		// 
		// libraryObjectSize
		// 
		resources.ApplyResources(this.libraryObjectSize, "libraryObjectSize");
		this.libraryObjectSize.Name = "libraryObjectSize";
		this.libraryObjectSize.ReadOnly = true;
		// 
		// libraryObjectBank
		// 
		this.libraryObjectBank.DecimalPlaces = 1;
		this.libraryObjectBank.Increment = new decimal(new int[] {
			1,
			0,
			0,
			65536});
		resources.ApplyResources(this.libraryObjectBank, "libraryObjectBank");
		this.libraryObjectBank.Maximum = new decimal(new int[] {
			3599,
			0,
			0,
			65536});
		this.libraryObjectBank.Name = "libraryObjectBank";
		// 
		// label114
		// 
		resources.ApplyResources(this.label114, "label114");
		this.label114.Name = "label114";
		// 
		// label1
		// 
		resources.ApplyResources(this.label1, "label1");
		this.label1.Name = "label1";
		// 
		// libraryObjectGuid
		// 
		this.libraryObjectGuid.BackColor = System.Drawing.SystemColors.Info;
		resources.ApplyResources(this.libraryObjectGuid, "libraryObjectGuid");
		this.libraryObjectGuid.Name = "libraryObjectGuid";
		this.libraryObjectGuid.ReadOnly = true;
		// 
		// libraryObjectPitch
		// 
		this.libraryObjectPitch.DecimalPlaces = 1;
		this.libraryObjectPitch.Increment = new decimal(new int[] {
			1,
			0,
			0,
			65536});
		resources.ApplyResources(this.libraryObjectPitch, "libraryObjectPitch");
		this.libraryObjectPitch.Maximum = new decimal(new int[] {
			3599,
			0,
			0,
			65536});
		this.libraryObjectPitch.Name = "libraryObjectPitch";
		// 
		// libraryObjectImage
		// 
		this.libraryObjectImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
		resources.ApplyResources(this.libraryObjectImage, "libraryObjectImage");
		this.libraryObjectImage.Name = "libraryObjectImage";
		this.libraryObjectImage.TabStop = false;
		// 
		// label18
		// 
		resources.ApplyResources(this.label18, "label18");
		this.label18.Name = "label18";
		// 
		// libraryObjectScale
		// 
		this.libraryObjectScale.DecimalPlaces = 3;
		this.libraryObjectScale.Increment = new decimal(new int[] {
			5,
			0,
			0,
			196608});
		resources.ApplyResources(this.libraryObjectScale, "libraryObjectScale");
		this.libraryObjectScale.Maximum = new decimal(new int[] {
			500,
			0,
			0,
			0});
		this.libraryObjectScale.Minimum = new decimal(new int[] {
			1,
			0,
			0,
			196608});
		this.libraryObjectScale.Name = "libraryObjectScale";
		this.libraryObjectScale.Value = new decimal(new int[] {
			1,
			0,
			0,
			0});
		this.libraryObjectScale.ValueChanged += new System.EventHandler(this.libraryObjectScale_ValueChanged);

		this.fsxShapePolyProperties.Controls.Add(this.editIndividualPoints);
		this.fsxShapePolyProperties.Controls.Add(this.shapePolyLandclassImage);
		this.fsxShapePolyProperties.Controls.Add(this.shapePolyTag);
		this.fsxShapePolyProperties.Controls.Add(this.shapePolyType);
		this.fsxShapePolyProperties.Controls.Add(this.label146);
		this.fsxShapePolyProperties.Controls.Add(this.label145);
		resources.ApplyResources(this.fsxShapePolyProperties, "fsxShapePolyProperties");
		this.fsxShapePolyProperties.Name = "fsxShapePolyProperties";
		this.fsxShapePolyProperties.Selected = false;
		// 
		// editIndividualPoints
		// 
		resources.ApplyResources(this.editIndividualPoints, "editIndividualPoints");
		this.editIndividualPoints.Name = "editIndividualPoints";
		this.editIndividualPoints.UseVisualStyleBackColor = true;
		this.editIndividualPoints.CheckedChanged += new System.EventHandler(this.editIndividualPoints_CheckedChanged);
		// 
		// shapePolyLandclassImage
		// 
		this.shapePolyLandclassImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
		resources.ApplyResources(this.shapePolyLandclassImage, "shapePolyLandclassImage");
		this.shapePolyLandclassImage.Name = "shapePolyLandclassImage";
		this.shapePolyLandclassImage.TabStop = false;
		// 
		// shapePolyTag
		// 
		this.shapePolyTag.FormattingEnabled = true;
		resources.ApplyResources(this.shapePolyTag, "shapePolyTag");
		this.shapePolyTag.Name = "shapePolyTag";
		this.shapePolyTag.SelectedIndexChanged += new System.EventHandler(this.ShapePolyTagSelectedIndexChanged);
		// 
		// shapePolyType
		// 
		this.shapePolyType.FormattingEnabled = true;
		resources.ApplyResources(this.shapePolyType, "shapePolyType");
		this.shapePolyType.Name = "shapePolyType";
		this.shapePolyType.SelectedIndexChanged += new System.EventHandler(this.ShapePolyTypeSelectedIndexChanged1);
		// 
		// label146
		// 
		resources.ApplyResources(this.label146, "label146");
		this.label146.Name = "label146";
		// 
		// label145
		// 
		resources.ApplyResources(this.label145, "label145");
		this.label145.Name = "label145";
		resources.ApplyResources(this.positionMarkerProperties, "positionMarkerProperties");
		this.positionMarkerProperties.Name = "positionMarkerProperties";
		this.positionMarkerProperties.Selected = false;

		waypointProperties.Controls.Add(this.waypointRegion);
		waypointProperties.Controls.Add(this.waypointIdent);
		waypointProperties.Controls.Add(this.label173);
		waypointProperties.Controls.Add(this.label172);
		waypointProperties.Controls.Add(this.label113);
		waypointProperties.Controls.Add(this.label109);
		waypointProperties.Controls.Add(this.waypointMagVar);
		waypointProperties.Controls.Add(this.waypointType);
		resources.ApplyResources(this.waypointProperties, "waypointProperties");
		this.waypointProperties.Name = "waypointProperties";
		this.waypointProperties.Selected = false;
		// 
		// waypointRegion
		// 
		this.waypointRegion.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
		this.waypointRegion.Flags = 0;
		this.waypointRegion.InvalidChars = new[] {'%','\'','*','"','+','?','>','<',':','\\'};
		resources.ApplyResources(this.waypointRegion, "waypointRegion");
		this.waypointRegion.Name = "waypointRegion";
		this.waypointRegion.Validating += new System.ComponentModel.CancelEventHandler(this.waypointRegion_Validating);
		// 
		// waypointIdent
		// 
		this.waypointIdent.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
		this.waypointIdent.Flags = 0;
		this.waypointIdent.InvalidChars = new[] {'%','\'','*','"','+','?','>','<',':','\\'};
		resources.ApplyResources(this.waypointIdent, "waypointIdent");
		this.waypointIdent.Name = "waypointIdent";
		this.waypointIdent.Validating += new System.ComponentModel.CancelEventHandler(this.waypointIdent_Validating);
		// 
		// label173
		// 
		resources.ApplyResources(this.label173, "label173");
		this.label173.Name = "label173";
		// 
		// label172
		// 
		resources.ApplyResources(this.label172, "label172");
		this.label172.Name = "label172";
		// 
		// label113
		// 
		resources.ApplyResources(this.label113, "label113");
		this.label113.Name = "label113";
		// 
		// label109
		// 
		resources.ApplyResources(this.label109, "label109");
		this.label109.Name = "label109";
		// 
		// waypointMagVar
		// 
		this.waypointMagVar.DecimalPlaces = 2;
		this.waypointMagVar.Increment = new decimal(new int[] {
			1,
			0,
			0,
			131072});
		resources.ApplyResources(this.waypointMagVar, "waypointMagVar");
		this.waypointMagVar.Maximum = new decimal(new int[] {
			180,
			0,
			0,
			0});
		this.waypointMagVar.Minimum = new decimal(new int[] {
			180,
			0,
			0,
			-2147483648});
		this.waypointMagVar.Name = "waypointMagVar";
		// 
		// waypointType
		// 
		this.waypointType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		this.waypointType.FormattingEnabled = true;
		resources.ApplyResources(this.waypointType, "waypointType");
		this.waypointType.Name = "waypointType";

		this.genericBuildingProperties.Controls.Add(this.label162);
		this.genericBuildingProperties.Controls.Add(this.genericBuildingLengthUnits);
		this.genericBuildingProperties.Controls.Add(this.genericBuildingImageComplexity);
		this.genericBuildingProperties.Controls.Add(this.genericBuildingWidthUnits);
		this.genericBuildingProperties.Controls.Add(this.label164);
		this.genericBuildingProperties.Controls.Add(this.label163);
		this.genericBuildingProperties.Controls.Add(this.genericBuildingLength);
		this.genericBuildingProperties.Controls.Add(this.genericBuildingWidth);
		this.genericBuildingProperties.Controls.Add(this.gnbFlagsGroup);
		this.genericBuildingProperties.Controls.Add(this.genericBuildingGetImage);
		this.genericBuildingProperties.Controls.Add(this.genericBuildingDescription);
		this.genericBuildingProperties.Controls.Add(this.genericBuildingDatabaseName);
		this.genericBuildingProperties.Controls.Add(this.genericBuildingImage);
		this.genericBuildingProperties.Controls.Add(this.label161);
		this.genericBuildingProperties.Controls.Add(this.genericBuildingType);
		resources.ApplyResources(this.genericBuildingProperties, "genericBuildingProperties");
		this.genericBuildingProperties.Name = "genericBuildingProperties";
		this.genericBuildingProperties.Selected = false;
		// 
		// label162
		// 
		resources.ApplyResources(this.label162, "label162");
		this.label162.Name = "label162";
		// 
		// genericBuildingLengthUnits
		// 
		resources.ApplyResources(this.genericBuildingLengthUnits, "genericBuildingLengthUnits");
		this.genericBuildingLengthUnits.Name = "genericBuildingLengthUnits";
		// 
		// genericBuildingImageComplexity
		// 
		this.genericBuildingImageComplexity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		this.genericBuildingImageComplexity.FormattingEnabled = true;
		resources.ApplyResources(this.genericBuildingImageComplexity, "genericBuildingImageComplexity");
		this.genericBuildingImageComplexity.Name = "genericBuildingImageComplexity";
		// 
		// genericBuildingWidthUnits
		// 
		resources.ApplyResources(this.genericBuildingWidthUnits, "genericBuildingWidthUnits");
		this.genericBuildingWidthUnits.Name = "genericBuildingWidthUnits";
		// 
		// label164
		// 
		resources.ApplyResources(this.label164, "label164");
		this.label164.Name = "label164";
		// 
		// label163
		// 
		resources.ApplyResources(this.label163, "label163");
		this.label163.Name = "label163";
		// 
		// genericBuildingLength
		// 
		this.genericBuildingLength.DecimalPlaces = 1;
		this.genericBuildingLength.Increment = new decimal(new int[] {
			1,
			0,
			0,
			65536});
		resources.ApplyResources(this.genericBuildingLength, "genericBuildingLength");
		this.genericBuildingLength.Maximum = new decimal(new int[] {
			5000,
			0,
			0,
			0});
		this.genericBuildingLength.Minimum = new decimal(new int[] {
			1,
			0,
			0,
			0});
		this.genericBuildingLength.Name = "genericBuildingLength";
		this.genericBuildingLength.Value = new decimal(new int[] {
			1,
			0,
			0,
			0});
		// 
		// genericBuildingWidth
		// 
		this.genericBuildingWidth.DecimalPlaces = 1;
		this.genericBuildingWidth.Increment = new decimal(new int[] {
			1,
			0,
			0,
			65536});
		resources.ApplyResources(this.genericBuildingWidth, "genericBuildingWidth");
		this.genericBuildingWidth.Maximum = new decimal(new int[] {
			5000,
			0,
			0,
			0});
		this.genericBuildingWidth.Minimum = new decimal(new int[] {
			1,
			0,
			0,
			0});
		this.genericBuildingWidth.Name = "genericBuildingWidth";
		this.genericBuildingWidth.Value = new decimal(new int[] {
			1,
			0,
			0,
			0});
		// 
		// gnbFlagsGroup
		// 
		this.gnbFlagsGroup.Controls.Add(this.gnbNoShadowCheckBox);
		this.gnbFlagsGroup.Controls.Add(this.gnbNoFogCheckBox);
		this.gnbFlagsGroup.Controls.Add(this.gnbNoCrashDetectCheckBox);
		this.gnbFlagsGroup.Controls.Add(this.gnbNoAutogenSuppressCheckBox);
		resources.ApplyResources(this.gnbFlagsGroup, "gnbFlagsGroup");
		this.gnbFlagsGroup.Name = "gnbFlagsGroup";
		this.gnbFlagsGroup.TabStop = false;
		// 
		// gnbNoShadowCheckBox
		// 
		resources.ApplyResources(this.gnbNoShadowCheckBox, "gnbNoShadowCheckBox");
		this.gnbNoShadowCheckBox.Name = "gnbNoShadowCheckBox";
		this.gnbNoShadowCheckBox.UseVisualStyleBackColor = true;
		// 
		// gnbNoFogCheckBox
		// 
		resources.ApplyResources(this.gnbNoFogCheckBox, "gnbNoFogCheckBox");
		this.gnbNoFogCheckBox.Name = "gnbNoFogCheckBox";
		this.gnbNoFogCheckBox.UseVisualStyleBackColor = true;
		// 
		// gnbNoCrashDetectCheckBox
		// 
		resources.ApplyResources(this.gnbNoCrashDetectCheckBox, "gnbNoCrashDetectCheckBox");
		this.gnbNoCrashDetectCheckBox.Name = "gnbNoCrashDetectCheckBox";
		this.gnbNoCrashDetectCheckBox.UseVisualStyleBackColor = true;
		// 
		// gnbNoAutogenSuppressCheckBox
		// 
		resources.ApplyResources(this.gnbNoAutogenSuppressCheckBox, "gnbNoAutogenSuppressCheckBox");
		this.gnbNoAutogenSuppressCheckBox.Name = "gnbNoAutogenSuppressCheckBox";
		this.gnbNoAutogenSuppressCheckBox.UseVisualStyleBackColor = true;
		// 
		// genericBuildingGetImage
		// 
		resources.ApplyResources(this.genericBuildingGetImage, "genericBuildingGetImage");
		this.genericBuildingGetImage.Name = "genericBuildingGetImage";
		toolTip1.SetToolTip(this.genericBuildingGetImage, resources.GetString("genericBuildingGetImage.ToolTip"));
		this.genericBuildingGetImage.UseVisualStyleBackColor = true;
		this.genericBuildingGetImage.Click += new System.EventHandler(this.genericBuildingGetImage_Click);
		// 
		// genericBuildingDescription
		// 
		resources.ApplyResources(this.genericBuildingDescription, "genericBuildingDescription");
		this.genericBuildingDescription.Name = "genericBuildingDescription";
		// 
		// genericBuildingDatabaseName
		// 
		this.genericBuildingDatabaseName.BackColor = System.Drawing.SystemColors.Info;
		resources.ApplyResources(this.genericBuildingDatabaseName, "genericBuildingDatabaseName");
		this.genericBuildingDatabaseName.Name = "genericBuildingDatabaseName";
		this.genericBuildingDatabaseName.ReadOnly = true;
		// 
		// genericBuildingImage
		// 
		resources.ApplyResources(this.genericBuildingImage, "genericBuildingImage");
		this.genericBuildingImage.Name = "genericBuildingImage";
		this.genericBuildingImage.TabStop = false;
		// 
		// label161
		// 
		resources.ApplyResources(this.label161, "label161");
		this.label161.Name = "label161";
		// 
		// genericBuildingType
		// 
		this.genericBuildingType.BackColor = System.Drawing.SystemColors.Info;
		resources.ApplyResources(this.genericBuildingType, "genericBuildingType");
		this.genericBuildingType.Name = "genericBuildingType";
		this.genericBuildingType.ReadOnly = true;

		this.shapeVectorProperties.Controls.Add(this.label168);
		this.shapeVectorProperties.Controls.Add(this.label167);
		this.shapeVectorProperties.Controls.Add(this.shapeVectorTag);
		this.shapeVectorProperties.Controls.Add(this.shapeVectorType);
		resources.ApplyResources(this.shapeVectorProperties, "shapeVectorProperties");
		this.shapeVectorProperties.Name = "shapeVectorProperties";
		this.shapeVectorProperties.Selected = false;
		// 
		// label168
		// 
		resources.ApplyResources(this.label168, "label168");
		this.label168.Name = "label168";
		// 
		// label167
		// 
		resources.ApplyResources(this.label167, "label167");
		this.label167.Name = "label167";
		// 
		// shapeVectorTag
		// 
		this.shapeVectorTag.FormattingEnabled = true;
		resources.ApplyResources(this.shapeVectorTag, "shapeVectorTag");
		this.shapeVectorTag.Name = "shapeVectorTag";
		// 
		// shapeVectorType
		// 
		this.shapeVectorType.FormattingEnabled = true;
		resources.ApplyResources(this.shapeVectorType, "shapeVectorType");
		this.shapeVectorType.Name = "shapeVectorType";
		this.shapeVectorType.SelectedIndexChanged += new System.EventHandler(this.shapeVectorType_SelectedIndexChanged);

		vertexProperties.Controls.Add(this.label194);
		vertexProperties.Controls.Add(this.latOffsetLabel);
		vertexProperties.Controls.Add(this.lonOffset);
		vertexProperties.Controls.Add(this.latOffset);
		vertexProperties.Controls.Add(this.setVertexAlt2FsAlt);
		resources.ApplyResources(this.vertexProperties, "vertexProperties");
		this.vertexProperties.Name = "vertexProperties";
		this.vertexProperties.Selected = false;
		// 
		// label194
		// 
		resources.ApplyResources(this.label194, "label194");
		this.label194.Name = "label194";
		// 
		// latOffsetLabel
		// 
		resources.ApplyResources(this.latOffsetLabel, "latOffsetLabel");
		this.latOffsetLabel.Name = "latOffsetLabel";
		// 
		// lonOffset
		// 
		resources.ApplyResources(this.lonOffset, "lonOffset");
		this.lonOffset.Name = "lonOffset";
		this.lonOffset.ReadOnly = true;
		// 
		// latOffset
		// 
		resources.ApplyResources(this.latOffset, "latOffset");
		this.latOffset.Name = "latOffset";
		this.latOffset.ReadOnly = true;
		// 
		// setVertexAlt2FsAlt
		// 
		resources.ApplyResources(this.setVertexAlt2FsAlt, "setVertexAlt2FsAlt");
		this.setVertexAlt2FsAlt.Name = "setVertexAlt2FsAlt";
		this.setVertexAlt2FsAlt.UseVisualStyleBackColor = true;
		this.setVertexAlt2FsAlt.Click += new System.EventHandler(this.setVertexAlt2FsAltClick);

		beaconProperties.Controls.Add(this.beaconFlagsGroup);
		beaconProperties.Controls.Add(this.groupBox5);
		beaconProperties.Controls.Add(this.label186);
		beaconProperties.Controls.Add(this.label185);
		beaconProperties.Controls.Add(this.beaconBaseType);
		beaconProperties.Controls.Add(this.beaconType);
		resources.ApplyResources(this.beaconProperties, "beaconProperties");
		this.beaconProperties.Name = "beaconProperties";
		this.beaconProperties.Selected = false;
		// 
		// beaconFlagsGroup
		// 
		this.beaconFlagsGroup.Controls.Add(this.beaconNoShadowCheckBox);
		this.beaconFlagsGroup.Controls.Add(this.beaconNoAutogenSuppressCheckBox);
		this.beaconFlagsGroup.Controls.Add(this.beaconNoFogCheckBox);
		this.beaconFlagsGroup.Controls.Add(this.beaconNoCrashDetectCheckBox);
		resources.ApplyResources(this.beaconFlagsGroup, "beaconFlagsGroup");
		this.beaconFlagsGroup.Name = "beaconFlagsGroup";
		this.beaconFlagsGroup.TabStop = false;
		// 
		// beaconNoShadowCheckBox
		// 
		resources.ApplyResources(this.beaconNoShadowCheckBox, "beaconNoShadowCheckBox");
		this.beaconNoShadowCheckBox.Name = "beaconNoShadowCheckBox";
		this.beaconNoShadowCheckBox.UseVisualStyleBackColor = true;
		// 
		// beaconNoAutogenSuppressCheckBox
		// 
		resources.ApplyResources(this.beaconNoAutogenSuppressCheckBox, "beaconNoAutogenSuppressCheckBox");
		this.beaconNoAutogenSuppressCheckBox.Name = "beaconNoAutogenSuppressCheckBox";
		this.beaconNoAutogenSuppressCheckBox.UseVisualStyleBackColor = true;
		// 
		// beaconNoFogCheckBox
		// 
		resources.ApplyResources(this.beaconNoFogCheckBox, "beaconNoFogCheckBox");
		this.beaconNoFogCheckBox.Name = "beaconNoFogCheckBox";
		this.beaconNoFogCheckBox.UseVisualStyleBackColor = true;
		// 
		// beaconNoCrashDetectCheckBox
		// 
		resources.ApplyResources(this.beaconNoCrashDetectCheckBox, "beaconNoCrashDetectCheckBox");
		this.beaconNoCrashDetectCheckBox.Name = "beaconNoCrashDetectCheckBox";
		this.beaconNoCrashDetectCheckBox.UseVisualStyleBackColor = true;
		// 
		// groupBox5
		// 
		this.groupBox5.Controls.Add(this.label187);
		this.groupBox5.Controls.Add(this.label188);
		this.groupBox5.Controls.Add(this.beaconImageComplexity);
		this.groupBox5.Controls.Add(this.beaconBank);
		this.groupBox5.Controls.Add(this.label189);
		this.groupBox5.Controls.Add(this.beaconPitch);
		this.groupBox5.Controls.Add(this.beaconAGL);
		resources.ApplyResources(this.groupBox5, "groupBox5");
		this.groupBox5.Name = "groupBox5";
		this.groupBox5.TabStop = false;
		// 
		// label187
		// 
		resources.ApplyResources(this.label187, "label187");
		this.label187.Name = "label187";
		// 
		// label188
		// 
		resources.ApplyResources(this.label188, "label188");
		this.label188.Name = "label188";
		// 
		// beaconImageComplexity
		// 
		this.beaconImageComplexity.FormattingEnabled = true;
		resources.ApplyResources(this.beaconImageComplexity, "beaconImageComplexity");
		this.beaconImageComplexity.Name = "beaconImageComplexity";
		// 
		// beaconBank
		// 
		this.beaconBank.DecimalPlaces = 1;
		this.beaconBank.Increment = new decimal(new int[] {
			1,
			0,
			0,
			65536});
		resources.ApplyResources(this.beaconBank, "beaconBank");
		this.beaconBank.Maximum = new decimal(new int[] {
			3599,
			0,
			0,
			65536});
		this.beaconBank.Name = "beaconBank";
		// 
		// label189
		// 
		resources.ApplyResources(this.label189, "label189");
		this.label189.Name = "label189";
		// 
		// beaconPitch
		// 
		this.beaconPitch.DecimalPlaces = 1;
		this.beaconPitch.Increment = new decimal(new int[] {
			1,
			0,
			0,
			65536});
		resources.ApplyResources(this.beaconPitch, "beaconPitch");
		this.beaconPitch.Maximum = new decimal(new int[] {
			3599,
			0,
			0,
			65536});
		this.beaconPitch.Name = "beaconPitch";
		// 
		// beaconAGL
		// 
		resources.ApplyResources(this.beaconAGL, "beaconAGL");
		this.beaconAGL.Name = "beaconAGL";
		this.beaconAGL.UseVisualStyleBackColor = true;
		// 
		// label186
		// 
		resources.ApplyResources(this.label186, "label186");
		this.label186.Name = "label186";
		// 
		// label185
		// 
		resources.ApplyResources(this.label185, "label185");
		this.label185.Name = "label185";
		// 
		// beaconBaseType
		// 
		this.beaconBaseType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		this.beaconBaseType.FormattingEnabled = true;
		resources.ApplyResources(this.beaconBaseType, "beaconBaseType");
		this.beaconBaseType.Name = "beaconBaseType";
		// 
		// beaconType
		// 
		this.beaconType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		this.beaconType.FormattingEnabled = true;
		resources.ApplyResources(this.beaconType, "beaconType");
		this.beaconType.Name = "beaconType";
		this.beaconType.SelectedIndexChanged += new System.EventHandler(this.beaconType_SelectedIndexChanged);

		effectProperties.Controls.Add(this.effectFlagsGroup);
		effectProperties.Controls.Add(this.groupBox17);
		effectProperties.Controls.Add(this.label184);
		effectProperties.Controls.Add(this.label175);
		effectProperties.Controls.Add(this.effectParms);
		effectProperties.Controls.Add(this.effectType);
		resources.ApplyResources(this.effectProperties, "effectProperties");
		this.effectProperties.Name = "effectProperties";
		this.effectProperties.Selected = false;
		// 
		// effectFlagsGroup
		// 
		this.effectFlagsGroup.Controls.Add(this.effectNoCrashDetectCheckBox);
		this.effectFlagsGroup.Controls.Add(this.effectNoShadowCheckBox);
		this.effectFlagsGroup.Controls.Add(this.effectNoAutogenSuppressCheckBox);
		this.effectFlagsGroup.Controls.Add(this.effectNoFogCheckBox);
		resources.ApplyResources(this.effectFlagsGroup, "effectFlagsGroup");
		this.effectFlagsGroup.Name = "effectFlagsGroup";
		this.effectFlagsGroup.TabStop = false;
		// 
		// effectNoCrashDetectCheckBox
		// 
		resources.ApplyResources(this.effectNoCrashDetectCheckBox, "effectNoCrashDetectCheckBox");
		this.effectNoCrashDetectCheckBox.Name = "effectNoCrashDetectCheckBox";
		this.effectNoCrashDetectCheckBox.UseVisualStyleBackColor = true;
		// 
		// effectNoShadowCheckBox
		// 
		resources.ApplyResources(this.effectNoShadowCheckBox, "effectNoShadowCheckBox");
		this.effectNoShadowCheckBox.Name = "effectNoShadowCheckBox";
		this.effectNoShadowCheckBox.UseVisualStyleBackColor = true;
		// 
		// effectNoAutogenSuppressCheckBox
		// 
		resources.ApplyResources(this.effectNoAutogenSuppressCheckBox, "effectNoAutogenSuppressCheckBox");
		this.effectNoAutogenSuppressCheckBox.Name = "effectNoAutogenSuppressCheckBox";
		this.effectNoAutogenSuppressCheckBox.UseVisualStyleBackColor = true;
		// 
		// effectNoFogCheckBox
		// 
		resources.ApplyResources(this.effectNoFogCheckBox, "effectNoFogCheckBox");
		this.effectNoFogCheckBox.Name = "effectNoFogCheckBox";
		this.effectNoFogCheckBox.UseVisualStyleBackColor = true;
		// 
		// groupBox17
		// 
		this.groupBox17.Controls.Add(this.label190);
		this.groupBox17.Controls.Add(this.label191);
		this.groupBox17.Controls.Add(this.effectImageComplexity);
		this.groupBox17.Controls.Add(this.effectBank);
		this.groupBox17.Controls.Add(this.label192);
		this.groupBox17.Controls.Add(this.effectPitch);
		this.groupBox17.Controls.Add(this.effectAGL);
		resources.ApplyResources(this.groupBox17, "groupBox17");
		this.groupBox17.Name = "groupBox17";
		this.groupBox17.TabStop = false;
		// 
		// label190
		// 
		resources.ApplyResources(this.label190, "label190");
		this.label190.Name = "label190";
		// 
		// label191
		// 
		resources.ApplyResources(this.label191, "label191");
		this.label191.Name = "label191";
		// 
		// effectImageComplexity
		// 
		this.effectImageComplexity.FormattingEnabled = true;
		resources.ApplyResources(this.effectImageComplexity, "effectImageComplexity");
		this.effectImageComplexity.Name = "effectImageComplexity";
		// 
		// effectBank
		// 
		this.effectBank.DecimalPlaces = 1;
		this.effectBank.Increment = new decimal(new int[] {
			1,
			0,
			0,
			65536});
		resources.ApplyResources(this.effectBank, "effectBank");
		this.effectBank.Maximum = new decimal(new int[] {
			3599,
			0,
			0,
			65536});
		this.effectBank.Name = "effectBank";
		// 
		// label192
		// 
		resources.ApplyResources(this.label192, "label192");
		this.label192.Name = "label192";
		// 
		// effectPitch
		// 
		this.effectPitch.DecimalPlaces = 1;
		this.effectPitch.Increment = new decimal(new int[] {
			1,
			0,
			0,
			65536});
		resources.ApplyResources(this.effectPitch, "effectPitch");
		this.effectPitch.Maximum = new decimal(new int[] {
			3599,
			0,
			0,
			65536});
		this.effectPitch.Name = "effectPitch";
		// 
		// effectAGL
		// 
		resources.ApplyResources(this.effectAGL, "effectAGL");
		this.effectAGL.Name = "effectAGL";
		this.effectAGL.UseVisualStyleBackColor = true;
		// 
		// label184
		// 
		resources.ApplyResources(this.label184, "label184");
		this.label184.Name = "label184";
		// 
		// label175
		// 
		resources.ApplyResources(this.label175, "label175");
		this.label175.Name = "label175";
		// 
		// effectParms
		// 
		this.effectParms.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
		resources.ApplyResources(this.effectParms, "effectParms");
		this.effectParms.Name = "effectParms";
		// 
		// effectType
		// 
		this.effectType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		this.effectType.FormattingEnabled = true;
		resources.ApplyResources(this.effectType, "effectType");
		this.effectType.Name = "effectType";
		resources.ApplyResources(this.fs9ShapePolyProperties, "fs9ShapePolyProperties");
		this.fs9ShapePolyProperties.Name = "fs9ShapePolyProperties";
		this.fs9ShapePolyProperties.Selected = false;
		resources.ApplyResources(this.helperShapeProperties, "helperShapeProperties");
		this.helperShapeProperties.Name = "helperShapeProperties";
		this.helperShapeProperties.Selected = false;

        // 
        // hideButton
        // 
        this.hideButton.BackColor = System.Drawing.Color.Red;
        resources.ApplyResources(this.hideButton, "hideButton");
        this.hideButton.ForeColor = System.Drawing.SystemColors.ButtonHighlight;
        this.hideButton.Name = "hideButton";
        this.hideButton.UseVisualStyleBackColor = false;
        this.hideButton.Click += new System.EventHandler(this.hideButton_Click);
        // 
        // locationGroup
        // 
        locationGroup.Controls.Add(this.editPosition);
        locationGroup.Controls.Add(this.altitude);
        locationGroup.Controls.Add(this.heading);
        locationGroup.Controls.Add(this.headingLabel);
        locationGroup.Controls.Add(this.altitudeLabel);
        locationGroup.Controls.Add(this.longitude);
        locationGroup.Controls.Add(this.longitudeLabel);
        locationGroup.Controls.Add(this.latitude);
        locationGroup.Controls.Add(this.latitudeLabel);
        resources.ApplyResources(this.locationGroup, "locationGroup");
        this.locationGroup.Name = "locationGroup";
        this.locationGroup.TabStop = false;
        // 
        // editPosition
        // 
        resources.ApplyResources(this.editPosition, "editPosition");
        this.editPosition.BackColor = System.Drawing.SystemColors.Control;
        this.editPosition.FlatAppearance.BorderColor = System.Drawing.Color.Gray;
        this.editPosition.FlatAppearance.BorderSize = 2;
        this.editPosition.FlatAppearance.CheckedBackColor = System.Drawing.Color.Lime;
        this.editPosition.Name = "editPosition";
        this.editPosition.UseVisualStyleBackColor = false;
        this.editPosition.CheckedChanged += new System.EventHandler(this.editPosition_CheckedChanged);
        // 
        // altitude
        // 
        this.altitude.AllowNegative = true;
        this.altitude.DigitsInGroup = 0;
        this.altitude.Flags = 0;
        resources.ApplyResources(this.altitude, "altitude");
        this.altitude.MaxDecimalPlaces = 3;
        this.altitude.MaxWholeDigits = 10;
        this.altitude.Name = "altitude";
        this.altitude.Prefix = "";
        this.altitude.RangeMax = 1.7976931348623157E+308D;
        this.altitude.RangeMin = -1.7976931348623157E+308D;
        this.altitude.TextChanged += new System.EventHandler(this.onAltitudeTextChanged);
        // 
        // heading
        // 
        this.heading.DecimalPlaces = 1;
        this.heading.Increment = new decimal(new int[] {
        1,
        0,
        0,
        65536});
        resources.ApplyResources(this.heading, "heading");
        this.heading.Maximum = new decimal(new int[] {
        360,
        0,
        0,
        0});
        this.heading.Name = "heading";
        // 
        // headingLabel
        // 
        resources.ApplyResources(this.headingLabel, "headingLabel");
        this.headingLabel.Name = "headingLabel";
        // 
        // altitudeLabel
        // 
        resources.ApplyResources(this.altitudeLabel, "altitudeLabel");
        this.altitudeLabel.Name = "altitudeLabel";
        // 
        // longitude
        // 
        resources.ApplyResources(this.longitude, "longitude");
        this.longitude.Name = "longitude";
        this.longitude.Validating += new System.ComponentModel.CancelEventHandler(this.longitude_Validating);
        // 
        // longitudeLabel
        // 
        resources.ApplyResources(this.longitudeLabel, "longitudeLabel");
        this.longitudeLabel.Name = "longitudeLabel";
        // 
        // latitude
        // 
        resources.ApplyResources(this.latitude, "latitude");
        this.latitude.Name = "latitude";
        this.latitude.Validating += new System.ComponentModel.CancelEventHandler(this.latitude_Validating);
        // 
        // latitudeLabel
        // 
        resources.ApplyResources(this.latitudeLabel, "latitudeLabel");
        this.latitudeLabel.Name = "latitudeLabel";

        // 
        // saveButton
        // 
        resources.ApplyResources(this.saveButton, "saveButton");
        this.saveButton.Name = "saveButton";
        this.saveButton.UseVisualStyleBackColor = true;
        this.saveButton.Click += new System.EventHandler(this.onSaveButtonClick);
        // 
        // cancelButton
        // 
        this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        resources.ApplyResources(this.cancelButton, "cancelButton");
        this.cancelButton.Name = "cancelButton";
        this.cancelButton.UseVisualStyleBackColor = true;
        this.cancelButton.Click += new System.EventHandler(this.cancelButtonClick);
        // 
        // errorProvider1
        // 
        this.errorProvider1.ContainerControl = this;
        // 
        // userLock
        // 
        resources.ApplyResources(this.userLock, "userLock");
        this.userLock.Name = "userLock";
        this.userLock.UseVisualStyleBackColor = true;
        // 
        // comment
        // 
        resources.ApplyResources(this.comment, "comment");
        this.comment.Name = "comment";
        // 
        // commentsLabel
        // 
        resources.ApplyResources(this.commentsLabel, "commentsLabel");
        this.commentsLabel.Name = "commentsLabel";
        // 
        // multipleSelection
        //
        resources.ApplyResources(this.multipleSelection, "multipleSelection");
        this.multipleSelection.ForeColor = System.Drawing.Color.Red;
        this.multipleSelection.Name = "multipleSelection";
        //
        // forceSkipCompile
        // 
        resources.ApplyResources(this.forceSkipCompile, "forceSkipCompile");
        this.forceSkipCompile.Name = "forceSkipCompile";
        this.forceSkipCompile.UseVisualStyleBackColor = true;
        // 
        // capsLockWarning
        // 
        resources.ApplyResources(this.capsLockWarning, "capsLockWarning");
        this.capsLockWarning.Name = "capsLockWarning";
        // 
        // glideSlopeAltitude
        // 
        this.glideSlopeAltitude.AllowNegative = true;
        this.glideSlopeAltitude.DigitsInGroup = 0;
        this.glideSlopeAltitude.Flags = 0;
        resources.ApplyResources(this.glideSlopeAltitude, "glideSlopeAltitude");
        this.glideSlopeAltitude.MaxDecimalPlaces = 3;
        this.glideSlopeAltitude.MaxWholeDigits = 10;
        this.glideSlopeAltitude.Name = "glideSlopeAltitude";
        this.glideSlopeAltitude.Prefix = "";
        this.glideSlopeAltitude.RangeMax = 1.7976931348623157E+308D;
        this.glideSlopeAltitude.RangeMin = -1.7976931348623157E+308D;
        // 
        // dmeAltitude
        // 
        this.dmeAltitude.AllowNegative = true;
        this.dmeAltitude.DigitsInGroup = 0;
        this.dmeAltitude.Flags = 0;
        resources.ApplyResources(this.dmeAltitude, "dmeAltitude");
        this.dmeAltitude.MaxDecimalPlaces = 3;
        this.dmeAltitude.MaxWholeDigits = 10;
        this.dmeAltitude.Name = "dmeAltitude";
        this.dmeAltitude.Prefix = "";
        this.dmeAltitude.RangeMax = 1.7976931348623157E+308D;
        this.dmeAltitude.RangeMin = -1.7976931348623157E+308D;
        // 
        // glideSlopeAltitudeLabel
        // 
        resources.ApplyResources(this.glideSlopeAltitudeLabel, "glideSlopeAltitudeLabel");
        this.glideSlopeAltitudeLabel.Name = "glideSlopeAltitudeLabel";
        // 
        // dmeAltitudeLabel
        // 
        resources.ApplyResources(this.dmeAltitudeLabel, "dmeAltitudeLabel");
        this.dmeAltitudeLabel.Name = "dmeAltitudeLabel";
        //
        // airlines
        // 
        this.airlines.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        this.airlines.FormattingEnabled = true;
        this.airlines.LimitToList = true;
        resources.ApplyResources(this.airlines, "airlines");
        this.airlines.Name = "airlines";
        // 
        // SYRITIACommonPropertiesDialog
        // 
        this.AcceptButton = this.saveButton;
        resources.ApplyResources(this, "$this");
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.CancelButton = this.cancelButton;
        this.ControlBox = false;
        this.Controls.Add(this.capsLockWarning);
        this.Controls.Add(this.forceSkipCompile);
        this.Controls.Add(this.multipleSelection);
        this.Controls.Add(this.commentsLabel);
        this.Controls.Add(this.comment);
        this.Controls.Add(this.userLock);
        this.Controls.Add(this.cancelButton);
        this.Controls.Add(this.saveButton);
        this.Controls.Add(this.locationGroup);
        this.Controls.Add(this.hideButton);
        this.Controls.Add(this.tabControl);
        this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
        this.MaximizeBox = false;
        this.MinimizeBox = false;
        this.Name = "SYRITIACommonPropertiesDialog";
        this.tabControl.ResumeLayout(false);
        this.tabControl.PerformLayout();
        this.airportProperties.ResumeLayout(false);
        this.airportProperties.PerformLayout();
        this.groupBox2.ResumeLayout(false);
        this.groupBox2.PerformLayout();
        ((System.ComponentModel.ISupportInitialize)(this.minorVersion)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.majorVersion)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.airportTestRadius)).EndInit();
	}
}
}
