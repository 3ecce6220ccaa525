/*
 * Sets up the property-page controls for taxi signs, navaids, runway markings and lights, ILS and
 * fuel triggers, applying localized resources and hooking up event handlers.
 */
namespace WelnoVex.AirportDesignEditor
{
    public partial class SYRITIACommonPropertiesDialog : System.Windows.Forms.Form
    {
        private void InitializeComponentPart3()
        {
            var componentResourceManager = new System.ComponentModel.ComponentResourceManager(typeof(SYRITIACommonPropertiesDialog));
            this.label96.Name = "label96";
            this.taxipointIndex.BorderStyle = System.Windows.Forms.BorderStyle.None;
            componentResourceManager.ApplyResources(this.taxipointIndex, "taxipointIndex");
            this.taxipointIndex.Name = "taxipointIndex";
            this.taxipointIndex.ReadOnly = true;
            this.taxipointOrientation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.taxipointOrientation.FormattingEnabled = true;
            componentResourceManager.ApplyResources(this.taxipointOrientation, "taxipointOrientation");
            this.taxipointOrientation.Name = "taxipointOrientation";
            this.taxipointType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.taxipointType.FormattingEnabled = true;
            componentResourceManager.ApplyResources(this.taxipointType, "taxipointType");
            this.taxipointType.Name = "taxipointType";
            this.taxisignProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.taxisignProperties.Controls.Add(this.taxisignParseError);
            this.taxisignProperties.Controls.Add(this.groupBox13);
            this.taxisignProperties.Controls.Add(this.groupBox12);
            this.taxisignProperties.Controls.Add(this.taxiSignImage);
            this.taxisignProperties.Controls.Add(this.label111);
            this.taxisignProperties.Controls.Add(this.label110);
            this.taxisignProperties.Controls.Add(this.taxisignLabel);
            this.taxisignProperties.Controls.Add(this.taxisignJustification);
            this.taxisignProperties.Controls.Add(this.taxisignSize);
            componentResourceManager.ApplyResources(this.taxisignProperties, "taxisignProperties");
            this.taxisignProperties.Name = "taxisignProperties";
            this.taxisignProperties.Selected = false;
            this.taxisignParseError.BackColor = System.Drawing.Color.FromArgb(255, 192, 192);
            componentResourceManager.ApplyResources(this.taxisignParseError, "taxisignParseError");
            this.taxisignParseError.Name = "taxisignParseError";
            this.taxisignParseError.ReadOnly = true;
            this.taxisignParseError.TextChanged += new System.EventHandler(this.taxisignParseError_TextChanged);
            this.groupBox13.Controls.Add(this.slopedProperties);
            this.groupBox13.Controls.Add(this.taxisignBothSides);
            this.groupBox13.Controls.Add(this.taxisignDash);
            this.groupBox13.Controls.Add(this.taxisignVerticalLine);
            this.groupBox13.Controls.Add(this.taxisignDot);
            this.groupBox13.Controls.Add(this.taxisignRunwayBoundary);
            this.groupBox13.Controls.Add(this.taxisignIlsBoundary);
            this.groupBox13.Controls.Add(this.taxisignDoNotEnter);
            this.groupBox13.Controls.Add(this.taxisignRightBorder);
            this.groupBox13.Controls.Add(this.taxisignUpRightArrow);
            this.groupBox13.Controls.Add(this.taxisignUpLeftArrow);
            this.groupBox13.Controls.Add(this.taxisignUpArrow);
            this.groupBox13.Controls.Add(this.taxisignDownRightArrow);
            this.groupBox13.Controls.Add(this.taxisigndownLeftArrow);
            this.groupBox13.Controls.Add(this.taxisignDownArrow);
            this.groupBox13.Controls.Add(this.taxisignRightArrow);
            this.groupBox13.Controls.Add(this.taxisignLeftArrow);
            this.groupBox13.Controls.Add(this.taxisignLeftBorder);
            componentResourceManager.ApplyResources(this.groupBox13, "groupBox13");
            this.groupBox13.Name = "groupBox13";
            this.groupBox13.TabStop = false;
            componentResourceManager.ApplyResources(this.slopedProperties, "slopedProperties");
            this.slopedProperties.Name = "slopedProperties";
            this.slopedProperties.UseVisualStyleBackColor = true;
            this.slopedProperties.Click += new System.EventHandler(this.OnSlopedProperties_Click);
            componentResourceManager.ApplyResources(this.taxisignBothSides, "taxisignBothSides");
            this.taxisignBothSides.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signBorhSides;
            this.taxisignBothSides.Name = "taxisignBothSides";
            this.toolTip1.SetToolTip(this.taxisignBothSides, componentResourceManager.GetString("taxisignBothSides.ToolTip"));
            this.taxisignBothSides.UseVisualStyleBackColor = true;
            this.taxisignBothSides.Click += new System.EventHandler(this.OnTaxisignBothSides_Click);
            componentResourceManager.ApplyResources(this.taxisignDash, "taxisignDash");
            this.taxisignDash.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signDash;
            this.taxisignDash.Name = "taxisignDash";
            this.toolTip1.SetToolTip(this.taxisignDash, componentResourceManager.GetString("taxisignDash.ToolTip"));
            this.taxisignDash.UseVisualStyleBackColor = true;
            this.taxisignDash.Click += new System.EventHandler(this.taxisignDash_Click);
            componentResourceManager.ApplyResources(this.taxisignVerticalLine, "taxisignVerticalLine");
            this.taxisignVerticalLine.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signVerticalLine;
            this.taxisignVerticalLine.Name = "taxisignVerticalLine";
            this.toolTip1.SetToolTip(this.taxisignVerticalLine, componentResourceManager.GetString("taxisignVerticalLine.ToolTip"));
            this.taxisignVerticalLine.UseVisualStyleBackColor = true;
            this.taxisignVerticalLine.Click += new System.EventHandler(this.taxisignVerticalLine_Click);
            componentResourceManager.ApplyResources(this.taxisignDot, "taxisignDot");
            this.taxisignDot.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signDot;
            this.taxisignDot.Name = "taxisignDot";
            this.toolTip1.SetToolTip(this.taxisignDot, componentResourceManager.GetString("taxisignDot.ToolTip"));
            this.taxisignDot.UseVisualStyleBackColor = true;
            this.taxisignDot.Click += new System.EventHandler(this.taxisignDot_Click);
            componentResourceManager.ApplyResources(this.taxisignRunwayBoundary, "taxisignRunwayBoundary");
            this.taxisignRunwayBoundary.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signRunwayBoundary;
            this.taxisignRunwayBoundary.Name = "taxisignRunwayBoundary";
            this.toolTip1.SetToolTip(this.taxisignRunwayBoundary, componentResourceManager.GetString("taxisignRunwayBoundary.ToolTip"));
            this.taxisignRunwayBoundary.UseVisualStyleBackColor = true;
            this.taxisignRunwayBoundary.Click += new System.EventHandler(this.taxisignRunwayBoundary_Click);
            componentResourceManager.ApplyResources(this.taxisignIlsBoundary, "taxisignIlsBoundary");
            this.taxisignIlsBoundary.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signIlsBoundary;
            this.taxisignIlsBoundary.Name = "taxisignIlsBoundary";
            this.toolTip1.SetToolTip(this.taxisignIlsBoundary, componentResourceManager.GetString("taxisignIlsBoundary.ToolTip"));
            this.taxisignIlsBoundary.UseVisualStyleBackColor = true;
            this.taxisignIlsBoundary.Click += new System.EventHandler(this.taxisignIlsBoundary_Click);
            componentResourceManager.ApplyResources(this.taxisignDoNotEnter, "taxisignDoNotEnter");
            this.taxisignDoNotEnter.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signNoEntry;
            this.taxisignDoNotEnter.Name = "taxisignDoNotEnter";
            this.toolTip1.SetToolTip(this.taxisignDoNotEnter, componentResourceManager.GetString("taxisignDoNotEnter.ToolTip"));
            this.taxisignDoNotEnter.UseVisualStyleBackColor = true;
            this.taxisignDoNotEnter.Click += new System.EventHandler(this.taxisignDoNotEnter_Click);
            componentResourceManager.ApplyResources(this.taxisignRightBorder, "taxisignRightBorder");
            this.taxisignRightBorder.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signRightBorder;
            this.taxisignRightBorder.Name = "taxisignRightBorder";
            this.toolTip1.SetToolTip(this.taxisignRightBorder, componentResourceManager.GetString("taxisignRightBorder.ToolTip"));
            this.taxisignRightBorder.UseVisualStyleBackColor = true;
            this.taxisignRightBorder.Click += new System.EventHandler(this.taxisignRightBorder_Click);
            componentResourceManager.ApplyResources(this.taxisignUpRightArrow, "taxisignUpRightArrow");
            this.taxisignUpRightArrow.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signRightUpArrow;
            this.taxisignUpRightArrow.Name = "taxisignUpRightArrow";
            this.toolTip1.SetToolTip(this.taxisignUpRightArrow, componentResourceManager.GetString("taxisignUpRightArrow.ToolTip"));
            this.taxisignUpRightArrow.UseVisualStyleBackColor = true;
            this.taxisignUpRightArrow.Click += new System.EventHandler(this.taxisignUpRightArrow_Click);
            componentResourceManager.ApplyResources(this.taxisignUpLeftArrow, "taxisignUpLeftArrow");
            this.taxisignUpLeftArrow.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signLeftUpArrow;
            this.taxisignUpLeftArrow.Name = "taxisignUpLeftArrow";
            this.toolTip1.SetToolTip(this.taxisignUpLeftArrow, componentResourceManager.GetString("taxisignUpLeftArrow.ToolTip"));
            this.taxisignUpLeftArrow.UseVisualStyleBackColor = true;
            this.taxisignUpLeftArrow.Click += new System.EventHandler(this.taxisignUpLeftArrow_Click);
            componentResourceManager.ApplyResources(this.taxisignUpArrow, "taxisignUpArrow");
            this.taxisignUpArrow.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signUpArrow;
            this.taxisignUpArrow.Name = "taxisignUpArrow";
            this.toolTip1.SetToolTip(this.taxisignUpArrow, componentResourceManager.GetString("taxisignUpArrow.ToolTip"));
            this.taxisignUpArrow.UseVisualStyleBackColor = true;
            this.taxisignUpArrow.Click += new System.EventHandler(this.taxisignUpArrow_Click);
            componentResourceManager.ApplyResources(this.taxisignDownRightArrow, "taxisignDownRightArrow");
            this.taxisignDownRightArrow.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signRightdownArrow;
            this.taxisignDownRightArrow.Name = "taxisignDownRightArrow";
            this.toolTip1.SetToolTip(this.taxisignDownRightArrow, componentResourceManager.GetString("taxisignDownRightArrow.ToolTip"));
            this.taxisignDownRightArrow.UseVisualStyleBackColor = true;
            this.taxisignDownRightArrow.Click += new System.EventHandler(this.taxisignDownRightArrow_Click);
            componentResourceManager.ApplyResources(this.taxisigndownLeftArrow, "taxisigndownLeftArrow");
            this.taxisigndownLeftArrow.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signLeftDownArrow;
            this.taxisigndownLeftArrow.Name = "taxisigndownLeftArrow";
            this.toolTip1.SetToolTip(this.taxisigndownLeftArrow, componentResourceManager.GetString("taxisigndownLeftArrow.ToolTip"));
            this.taxisigndownLeftArrow.UseVisualStyleBackColor = true;
            this.taxisigndownLeftArrow.Click += new System.EventHandler(this.taxisigndownLeftArrow_Click);
            componentResourceManager.ApplyResources(this.taxisignDownArrow, "taxisignDownArrow");
            this.taxisignDownArrow.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signDownArrow;
            this.taxisignDownArrow.Name = "taxisignDownArrow";
            this.toolTip1.SetToolTip(this.taxisignDownArrow, componentResourceManager.GetString("taxisignDownArrow.ToolTip"));
            this.taxisignDownArrow.UseVisualStyleBackColor = true;
            this.taxisignDownArrow.Click += new System.EventHandler(this.taxisignDownArrow_Click);
            componentResourceManager.ApplyResources(this.taxisignRightArrow, "taxisignRightArrow");
            this.taxisignRightArrow.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signRightArrow;
            this.taxisignRightArrow.Name = "taxisignRightArrow";
            this.toolTip1.SetToolTip(this.taxisignRightArrow, componentResourceManager.GetString("taxisignRightArrow.ToolTip"));
            this.taxisignRightArrow.UseVisualStyleBackColor = true;
            this.taxisignRightArrow.Click += new System.EventHandler(this.taxisignRightArrow_Click);
            componentResourceManager.ApplyResources(this.taxisignLeftArrow, "taxisignLeftArrow");
            this.taxisignLeftArrow.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signleftArrow;
            this.taxisignLeftArrow.Name = "taxisignLeftArrow";
            this.toolTip1.SetToolTip(this.taxisignLeftArrow, componentResourceManager.GetString("taxisignLeftArrow.ToolTip"));
            this.taxisignLeftArrow.UseVisualStyleBackColor = true;
            this.taxisignLeftArrow.Click += new System.EventHandler(this.taxisignLeftArrow_Click);
            componentResourceManager.ApplyResources(this.taxisignLeftBorder, "taxisignLeftBorder");
            this.taxisignLeftBorder.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signLeftBorder;
            this.taxisignLeftBorder.Name = "taxisignLeftBorder";
            this.toolTip1.SetToolTip(this.taxisignLeftBorder, componentResourceManager.GetString("taxisignLeftBorder.ToolTip"));
            this.taxisignLeftBorder.UseVisualStyleBackColor = true;
            this.taxisignLeftBorder.Click += new System.EventHandler(this.taxisignLeftBorder_Click);
            this.groupBox12.Controls.Add(this.distanceRemainingType);
            this.groupBox12.Controls.Add(this.taxisignMandatoryType);
            this.groupBox12.Controls.Add(this.taxisignInformationType);
            this.groupBox12.Controls.Add(this.taxisignDirectionType);
            this.groupBox12.Controls.Add(this.taxisignLocationType);
            componentResourceManager.ApplyResources(this.groupBox12, "groupBox12");
            this.groupBox12.Name = "groupBox12";
            this.groupBox12.TabStop = false;
            componentResourceManager.ApplyResources(this.distanceRemainingType, "distanceRemainingType");
            this.distanceRemainingType.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signDistanceRemaining2;
            this.distanceRemainingType.Name = "distanceRemainingType";
            this.toolTip1.SetToolTip(this.distanceRemainingType, componentResourceManager.GetString("distanceRemainingType.ToolTip"));
            this.distanceRemainingType.UseVisualStyleBackColor = true;
            this.distanceRemainingType.Click += new System.EventHandler(this.distanceRemainingType_Click);
            this.taxisignMandatoryType.BackgroundImage = global::WelnoVex.AirportDesignEditor.Properties.Resources.signMandatory;
            componentResourceManager.ApplyResources(this.taxisignMandatoryType, "taxisignMandatoryType");
            this.taxisignMandatoryType.Name = "taxisignMandatoryType";
            this.toolTip1.SetToolTip(this.taxisignMandatoryType, componentResourceManager.GetString("taxisignMandatoryType.ToolTip"));
            this.taxisignMandatoryType.UseVisualStyleBackColor = true;
            this.taxisignMandatoryType.Click += new System.EventHandler(this.taxisignMandatoryType_Click);
            componentResourceManager.ApplyResources(this.taxisignInformationType, "taxisignInformationType");
            this.taxisignInformationType.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signInformation;
            this.taxisignInformationType.Name = "taxisignInformationType";
            this.toolTip1.SetToolTip(this.taxisignInformationType, componentResourceManager.GetString("taxisignInformationType.ToolTip"));
            this.taxisignInformationType.UseVisualStyleBackColor = true;
            this.taxisignInformationType.Click += new System.EventHandler(this.taxisignInformationType_Click);
            componentResourceManager.ApplyResources(this.taxisignDirectionType, "taxisignDirectionType");
            this.taxisignDirectionType.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signDirection;
            this.taxisignDirectionType.Name = "taxisignDirectionType";
            this.toolTip1.SetToolTip(this.taxisignDirectionType, componentResourceManager.GetString("taxisignDirectionType.ToolTip"));
            this.taxisignDirectionType.UseVisualStyleBackColor = true;
            this.taxisignDirectionType.Click += new System.EventHandler(this.taxisignDirectionType_Click);
            componentResourceManager.ApplyResources(this.taxisignLocationType, "taxisignLocationType");
            this.taxisignLocationType.Image = global::WelnoVex.AirportDesignEditor.Properties.Resources.signLocation;
            this.taxisignLocationType.Name = "taxisignLocationType";
            this.toolTip1.SetToolTip(this.taxisignLocationType, componentResourceManager.GetString("taxisignLocationType.ToolTip"));
            this.taxisignLocationType.UseVisualStyleBackColor = true;
            this.taxisignLocationType.Click += new System.EventHandler(this.taxisignLocationType_Click);
            componentResourceManager.ApplyResources(this.taxiSignImage, "taxiSignImage");
            this.taxiSignImage.Name = "taxiSignImage";
            this.taxiSignImage.TabStop = false;
            componentResourceManager.ApplyResources(this.label111, "label111");
            this.label111.Name = "label111";
            componentResourceManager.ApplyResources(this.label110, "label110");
            this.label110.Name = "label110";
            componentResourceManager.ApplyResources(this.taxisignLabel, "taxisignLabel");
            this.taxisignLabel.Name = "taxisignLabel";
            this.taxisignLabel.TextChanged += new System.EventHandler(this.taxisignLabel_TextChanged);
            this.taxisignLabel.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.taxisignLabel_KeyPress);
            this.taxisignJustification.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.taxisignJustification.FormattingEnabled = true;
            componentResourceManager.ApplyResources(this.taxisignJustification, "taxisignJustification");
            this.taxisignJustification.Name = "taxisignJustification";
            this.taxisignSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.taxisignSize.FormattingEnabled = true;
            componentResourceManager.ApplyResources(this.taxisignSize, "taxisignSize");
            this.taxisignSize.Name = "taxisignSize";
            this.towerProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.towerProperties.Controls.Add(this.textBox2);
            componentResourceManager.ApplyResources(this.towerProperties, "towerProperties");
            this.towerProperties.Name = "towerProperties";
            this.towerProperties.Selected = false;
            this.textBox2.BackColor = System.Drawing.SystemColors.Info;
            componentResourceManager.ApplyResources(this.textBox2, "textBox2");
            this.textBox2.Name = "textBox2";
            this.textBox2.ReadOnly = true;
            this.vorProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.vorProperties.Controls.Add(this.vorSetDefaultRange);
            this.vorProperties.Controls.Add(this.vorName);
            this.vorProperties.Controls.Add(this.label183);
            this.vorProperties.Controls.Add(this.vorRegionID);
            this.vorProperties.Controls.Add(this.vorIdent);
            this.vorProperties.Controls.Add(this.vorRangeUnits);
            this.vorProperties.Controls.Add(this.label176);
            this.vorProperties.Controls.Add(this.label177);
            this.vorProperties.Controls.Add(this.label178);
            this.vorProperties.Controls.Add(this.label179);
            this.vorProperties.Controls.Add(this.vorMagVar);
            this.vorProperties.Controls.Add(this.label180);
            this.vorProperties.Controls.Add(this.vorRange);
            this.vorProperties.Controls.Add(this.label181);
            this.vorProperties.Controls.Add(this.vorFrequency);
            this.vorProperties.Controls.Add(this.label182);
            this.vorProperties.Controls.Add(this.vorType);
            this.vorProperties.Controls.Add(this.groupBox16);
            componentResourceManager.ApplyResources(this.vorProperties, "vorProperties");
            this.vorProperties.Name = "vorProperties";
            this.vorProperties.Selected = false;
            componentResourceManager.ApplyResources(this.vorSetDefaultRange, "vorSetDefaultRange");
            this.vorSetDefaultRange.Name = "vorSetDefaultRange";
            this.vorSetDefaultRange.UseVisualStyleBackColor = true;
            this.vorSetDefaultRange.Click += new System.EventHandler(this.vorSetDefaultRange_Click);
            this.vorName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            ((AMS.TextBox.TextBox)this.vorName).Flags = 0;
            this.vorName.InvalidChars = new char[] {
                '%',
                '\'',
                '*',
                '"',
                '+',
                '?',
                '>',
                '<',
                ':',
                '\\',
                '0',
                '1',
                '2',
                '3',
                '4',
                '5',
                '6',
                '7',
                '8',
                '9',
                '.',
                ',',
                '|'
            };
            componentResourceManager.ApplyResources(this.vorName, "vorName");
            this.vorName.Name = "vorName";
            componentResourceManager.ApplyResources(this.label183, "label183");
            this.label183.Name = "label183";
            this.vorRegionID.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            ((AMS.TextBox.TextBox)this.vorRegionID).Flags = 0;
            this.vorRegionID.InvalidChars = new char[] {
                '%',
                '\'',
                '*',
                '"',
                '+',
                '?',
                '>',
                '<',
                ':',
                '\\'
            };
            componentResourceManager.ApplyResources(this.vorRegionID, "vorRegionID");
            this.vorRegionID.Name = "vorRegionID";
            this.vorIdent.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            ((AMS.TextBox.TextBox)this.vorIdent).Flags = 0;
            this.vorIdent.InvalidChars = new char[] {
                '%',
                '\'',
                '*',
                '"',
                '+',
                '?',
                '>',
                '<',
                ':',
                '\\'
            };
            componentResourceManager.ApplyResources(this.vorIdent, "vorIdent");
            this.vorIdent.Name = "vorIdent";
            componentResourceManager.ApplyResources(this.vorRangeUnits, "vorRangeUnits");
            this.vorRangeUnits.Name = "vorRangeUnits";
            componentResourceManager.ApplyResources(this.label176, "label176");
            this.label176.Name = "label176";
            componentResourceManager.ApplyResources(this.label177, "label177");
            this.label177.Name = "label177";
            componentResourceManager.ApplyResources(this.label178, "label178");
            this.label178.Name = "label178";
            componentResourceManager.ApplyResources(this.label179, "label179");
            this.label179.Name = "label179";
            this.vorMagVar.DecimalPlaces = 2;
            this.vorMagVar.Increment = new decimal(new int[4] { 1, 0, 0, 131072 });
            componentResourceManager.ApplyResources(this.vorMagVar, "vorMagVar");
            this.vorMagVar.Maximum = new decimal(new int[4] { 180, 0, 0, 0 });
            this.vorMagVar.Minimum = new decimal(new int[4] { 180, 0, 0, -2147483648 });
            this.vorMagVar.Name = "vorMagVar";
            componentResourceManager.ApplyResources(this.label180, "label180");
            this.label180.Name = "label180";
            this.vorRange.DecimalPlaces = 1;
            this.vorRange.Increment = new decimal(new int[4] { 1, 0, 0, 65536 });
            componentResourceManager.ApplyResources(this.vorRange, "vorRange");
            this.vorRange.Maximum = new decimal(new int[4] { 200, 0, 0, 0 });
            this.vorRange.Name = "vorRange";
            componentResourceManager.ApplyResources(this.label181, "label181");
            this.label181.Name = "label181";
            this.vorFrequency.DecimalPlaces = 3;
            this.vorFrequency.Increment = new decimal(new int[4] { 5, 0, 0, 131072 });
            componentResourceManager.ApplyResources(this.vorFrequency, "vorFrequency");
            this.vorFrequency.Maximum = new decimal(new int[4] { 11795, 0, 0, 131072 });
            this.vorFrequency.Minimum = new decimal(new int[4] { 1082, 0, 0, 65536 });
            this.vorFrequency.Name = "vorFrequency";
            this.vorFrequency.Value = new decimal(new int[4] { 1129, 0, 0, 65536 });
            componentResourceManager.ApplyResources(this.label182, "label182");
            this.label182.Name = "label182";
            this.vorType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.vorType.FormattingEnabled = true;
            componentResourceManager.ApplyResources(this.vorType, "vorType");
            this.vorType.Name = "vorType";
            this.vorType.SelectedIndexChanged += new System.EventHandler(this.vorType_SelectedIndexChanged);
            this.groupBox16.Controls.Add(this.dmeOnly);
            this.groupBox16.Controls.Add(this.vorAndDme);
            this.groupBox16.Controls.Add(this.vorOnly);
            componentResourceManager.ApplyResources(this.groupBox16, "groupBox16");
            this.groupBox16.Name = "groupBox16";
            this.groupBox16.TabStop = false;
            componentResourceManager.ApplyResources(this.dmeOnly, "dmeOnly");
            this.dmeOnly.Name = "dmeOnly";
            this.dmeOnly.TabStop = true;
            this.dmeOnly.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.vorAndDme, "vorAndDme");
            this.vorAndDme.Name = "vorAndDme";
            this.vorAndDme.TabStop = true;
            this.vorAndDme.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.vorOnly, "vorOnly");
            this.vorOnly.Name = "vorOnly";
            this.vorOnly.TabStop = true;
            this.vorOnly.UseVisualStyleBackColor = true;
            this.tacanProperties.Controls.Add(this.tacanDmeOnly);
            this.tacanProperties.Controls.Add(this.tacanChannel);
            this.tacanProperties.Controls.Add(this.tacanSetDefaultRange);
            this.tacanProperties.Controls.Add(this.tacanName);
            this.tacanProperties.Controls.Add(this.tacanRegionID);
            this.tacanProperties.Controls.Add(this.tacanIdent);
            this.tacanProperties.Controls.Add(this.tacanRangeUnits);
            this.tacanProperties.Controls.Add(this.label197);
            this.tacanProperties.Controls.Add(this.label198);
            this.tacanProperties.Controls.Add(this.label199);
            this.tacanProperties.Controls.Add(this.label200);
            this.tacanProperties.Controls.Add(this.tacanMagVar);
            this.tacanProperties.Controls.Add(this.label201);
            this.tacanProperties.Controls.Add(this.tacanRange);
            this.tacanProperties.Controls.Add(this.label202);
            componentResourceManager.ApplyResources(this.tacanProperties, "tacanProperties");
            this.tacanProperties.Name = "tacanProperties";
            this.tacanProperties.Selected = false;
            componentResourceManager.ApplyResources(this.tacanDmeOnly, "tacanDmeOnly");
            this.tacanDmeOnly.Name = "tacanDmeOnly";
            this.tacanDmeOnly.UseVisualStyleBackColor = true;
            this.tacanChannel.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            ((AMS.TextBox.TextBox)this.tacanChannel).Flags = 0;
            this.tacanChannel.InvalidChars = new char[] {
                '%',
                '\'',
                '*',
                '"',
                '+',
                '?',
                '>',
                '<',
                ':',
                '\\'
            };
            componentResourceManager.ApplyResources(this.tacanChannel, "tacanChannel");
            this.tacanChannel.Name = "tacanChannel";
            componentResourceManager.ApplyResources(this.tacanSetDefaultRange, "tacanSetDefaultRange");
            this.tacanSetDefaultRange.Name = "tacanSetDefaultRange";
            this.tacanSetDefaultRange.UseVisualStyleBackColor = true;
            this.tacanSetDefaultRange.Click += new System.EventHandler(this.tacanSetDefaultRange_Click);
            this.tacanName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            ((AMS.TextBox.TextBox)this.tacanName).Flags = 0;
            this.tacanName.InvalidChars = new char[] {
                '%',
                '\'',
                '*',
                '"',
                '+',
                '?',
                '>',
                '<',
                ':',
                '\\',
                '0',
                '1',
                '2',
                '3',
                '4',
                '5',
                '6',
                '7',
                '8',
                '9',
                '.',
                ',',
                '|'
            };
            componentResourceManager.ApplyResources(this.tacanName, "tacanName");
            this.tacanName.Name = "tacanName";
            this.tacanRegionID.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            ((AMS.TextBox.TextBox)this.tacanRegionID).Flags = 0;
            this.tacanRegionID.InvalidChars = new char[] {
                '%',
                '\'',
                '*',
                '"',
                '+',
                '?',
                '>',
                '<',
                ':',
                '\\'
            };
            componentResourceManager.ApplyResources(this.tacanRegionID, "tacanRegionID");
            this.tacanRegionID.Name = "tacanRegionID";
            this.tacanIdent.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            ((AMS.TextBox.TextBox)this.tacanIdent).Flags = 0;
            this.tacanIdent.InvalidChars = new char[] {
                '%',
                '\'',
                '*',
                '"',
                '+',
                '?',
                '>',
                '<',
                ':',
                '\\'
            };
            componentResourceManager.ApplyResources(this.tacanIdent, "tacanIdent");
            this.tacanIdent.Name = "tacanIdent";
            componentResourceManager.ApplyResources(this.tacanRangeUnits, "tacanRangeUnits");
            this.tacanRangeUnits.Name = "tacanRangeUnits";
            componentResourceManager.ApplyResources(this.label197, "label197");
            this.label197.Name = "label197";
            componentResourceManager.ApplyResources(this.label198, "label198");
            this.label198.Name = "label198";
            componentResourceManager.ApplyResources(this.label199, "label199");
            this.label199.Name = "label199";
            componentResourceManager.ApplyResources(this.label200, "label200");
            this.label200.Name = "label200";
            this.tacanMagVar.DecimalPlaces = 2;
            this.tacanMagVar.Increment = new decimal(new int[4] { 1, 0, 0, 131072 });
            componentResourceManager.ApplyResources(this.tacanMagVar, "tacanMagVar");
            this.tacanMagVar.Maximum = new decimal(new int[4] { 180, 0, 0, 0 });
            this.tacanMagVar.Minimum = new decimal(new int[4] { 180, 0, 0, -2147483648 });
            this.tacanMagVar.Name = "tacanMagVar";
            componentResourceManager.ApplyResources(this.label201, "label201");
            this.label201.Name = "label201";
            this.tacanRange.DecimalPlaces = 1;
            this.tacanRange.Increment = new decimal(new int[4] { 1, 0, 0, 65536 });
            componentResourceManager.ApplyResources(this.tacanRange, "tacanRange");
            this.tacanRange.Maximum = new decimal(new int[4] { 200, 0, 0, 0 });
            this.tacanRange.Name = "tacanRange";
            componentResourceManager.ApplyResources(this.label202, "label202");
            this.label202.Name = "label202";
            this.runwayMarkingProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.runwayMarkingProperties.Controls.Add(this.runwayNoThresholdEndArrows);
            this.runwayMarkingProperties.Controls.Add(this.runwayLeadingZeroIndent);
            this.runwayMarkingProperties.Controls.Add(this.runwayAlternatePrecision);
            this.runwayMarkingProperties.Controls.Add(this.runwayAlternateFixedDistance);
            this.runwayMarkingProperties.Controls.Add(this.runwayAlternateTouchdown);
            this.runwayMarkingProperties.Controls.Add(this.runwayAlternateThreshold);
            this.runwayMarkingProperties.Controls.Add(this.groupBox15);
            this.runwayMarkingProperties.Controls.Add(this.runwaySecondaryStol);
            this.runwayMarkingProperties.Controls.Add(this.runwayPrimaryStol);
            this.runwayMarkingProperties.Controls.Add(this.runwaySecondaryClosed);
            this.runwayMarkingProperties.Controls.Add(this.runwayPrimaryClosed);
            this.runwayMarkingProperties.Controls.Add(this.runwaySingleEnd);
            this.runwayMarkingProperties.Controls.Add(this.runwayEdgePavement);
            this.runwayMarkingProperties.Controls.Add(this.runwayPrecision);
            this.runwayMarkingProperties.Controls.Add(this.runwayIdent);
            this.runwayMarkingProperties.Controls.Add(this.runwayDashes);
            this.runwayMarkingProperties.Controls.Add(this.runwayTouchdown);
            this.runwayMarkingProperties.Controls.Add(this.runwayFixedDistance);
            this.runwayMarkingProperties.Controls.Add(this.runwayThreshold);
            this.runwayMarkingProperties.Controls.Add(this.runwayEdges);
            componentResourceManager.ApplyResources(this.runwayMarkingProperties, "runwayMarkingProperties");
            this.runwayMarkingProperties.Name = "runwayMarkingProperties";
            this.runwayMarkingProperties.Selected = false;
            componentResourceManager.ApplyResources(this.runwayNoThresholdEndArrows, "runwayNoThresholdEndArrows");
            this.runwayNoThresholdEndArrows.Name = "runwayNoThresholdEndArrows";
            this.runwayNoThresholdEndArrows.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayLeadingZeroIndent, "runwayLeadingZeroIndent");
            this.runwayLeadingZeroIndent.Name = "runwayLeadingZeroIndent";
            this.runwayLeadingZeroIndent.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayAlternatePrecision, "runwayAlternatePrecision");
            this.runwayAlternatePrecision.Name = "runwayAlternatePrecision";
            this.runwayAlternatePrecision.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayAlternateFixedDistance, "runwayAlternateFixedDistance");
            this.runwayAlternateFixedDistance.Name = "runwayAlternateFixedDistance";
            this.runwayAlternateFixedDistance.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayAlternateTouchdown, "runwayAlternateTouchdown");
            this.runwayAlternateTouchdown.Name = "runwayAlternateTouchdown";
            this.runwayAlternateTouchdown.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayAlternateThreshold, "runwayAlternateThreshold");
            this.runwayAlternateThreshold.Name = "runwayAlternateThreshold";
            this.runwayAlternateThreshold.UseVisualStyleBackColor = true;
            this.groupBox15.Controls.Add(this.secondaryMarkingBiasUnits);
            this.groupBox15.Controls.Add(this.primaryMarkingBiasUnits);
            this.groupBox15.Controls.Add(this.label69);
            this.groupBox15.Controls.Add(this.label68);
            this.groupBox15.Controls.Add(this.runwaySecondaryMarkingBias);
            this.groupBox15.Controls.Add(this.runwayPrimaryMarkingBias);
            componentResourceManager.ApplyResources(this.groupBox15, "groupBox15");
            this.groupBox15.Name = "groupBox15";
            this.groupBox15.TabStop = false;
            componentResourceManager.ApplyResources(this.secondaryMarkingBiasUnits, "secondaryMarkingBiasUnits");
            this.secondaryMarkingBiasUnits.Name = "secondaryMarkingBiasUnits";
            componentResourceManager.ApplyResources(this.primaryMarkingBiasUnits, "primaryMarkingBiasUnits");
            this.primaryMarkingBiasUnits.Name = "primaryMarkingBiasUnits";
            componentResourceManager.ApplyResources(this.label69, "label69");
            this.label69.Name = "label69";
            componentResourceManager.ApplyResources(this.label68, "label68");
            this.label68.Name = "label68";
            this.runwaySecondaryMarkingBias.DecimalPlaces = 1;
            this.runwaySecondaryMarkingBias.Increment = new decimal(new int[4] { 1, 0, 0, 65536 });
            componentResourceManager.ApplyResources(this.runwaySecondaryMarkingBias, "runwaySecondaryMarkingBias");
            this.runwaySecondaryMarkingBias.Maximum = new decimal(new int[4] { 5000, 0, 0, 0 });
            this.runwaySecondaryMarkingBias.Name = "runwaySecondaryMarkingBias";
            this.runwayPrimaryMarkingBias.DecimalPlaces = 1;
            this.runwayPrimaryMarkingBias.Increment = new decimal(new int[4] { 1, 0, 0, 65536 });
            componentResourceManager.ApplyResources(this.runwayPrimaryMarkingBias, "runwayPrimaryMarkingBias");
            this.runwayPrimaryMarkingBias.Maximum = new decimal(new int[4] { 5000, 0, 0, 0 });
            this.runwayPrimaryMarkingBias.Name = "runwayPrimaryMarkingBias";
            componentResourceManager.ApplyResources(this.runwaySecondaryStol, "runwaySecondaryStol");
            this.runwaySecondaryStol.Name = "runwaySecondaryStol";
            this.runwaySecondaryStol.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayPrimaryStol, "runwayPrimaryStol");
            this.runwayPrimaryStol.Name = "runwayPrimaryStol";
            this.runwayPrimaryStol.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwaySecondaryClosed, "runwaySecondaryClosed");
            this.runwaySecondaryClosed.Name = "runwaySecondaryClosed";
            this.runwaySecondaryClosed.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayPrimaryClosed, "runwayPrimaryClosed");
            this.runwayPrimaryClosed.Name = "runwayPrimaryClosed";
            this.runwayPrimaryClosed.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwaySingleEnd, "runwaySingleEnd");
            this.runwaySingleEnd.Name = "runwaySingleEnd";
            this.runwaySingleEnd.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayEdgePavement, "runwayEdgePavement");
            this.runwayEdgePavement.Name = "runwayEdgePavement";
            this.runwayEdgePavement.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayPrecision, "runwayPrecision");
            this.runwayPrecision.Name = "runwayPrecision";
            this.runwayPrecision.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayIdent, "runwayIdent");
            this.runwayIdent.Name = "runwayIdent";
            this.runwayIdent.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayDashes, "runwayDashes");
            this.runwayDashes.Name = "runwayDashes";
            this.runwayDashes.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayTouchdown, "runwayTouchdown");
            this.runwayTouchdown.Name = "runwayTouchdown";
            this.runwayTouchdown.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayFixedDistance, "runwayFixedDistance");
            this.runwayFixedDistance.Name = "runwayFixedDistance";
            this.runwayFixedDistance.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayThreshold, "runwayThreshold");
            this.runwayThreshold.Name = "runwayThreshold";
            this.runwayThreshold.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayEdges, "runwayEdges");
            this.runwayEdges.Name = "runwayEdges";
            this.runwayEdges.UseVisualStyleBackColor = true;
            this.runwayLightProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.runwayLightProperties.Controls.Add(this.groupBox14);
            this.runwayLightProperties.Controls.Add(this.groupRunwayPrimaryApproachLights);
            this.runwayLightProperties.Controls.Add(this.groupRunwaySecondaryApproachLights);
            this.runwayLightProperties.Controls.Add(this.gotRunwaySecondaryApproachLights);
            this.runwayLightProperties.Controls.Add(this.gotRunwayPrimaryApproachLights);
            componentResourceManager.ApplyResources(this.runwayLightProperties, "runwayLightProperties");
            this.runwayLightProperties.Name = "runwayLightProperties";
            this.runwayLightProperties.Selected = false;
            this.groupBox14.Controls.Add(this.label64);
            this.groupBox14.Controls.Add(this.runwayCenterRedLights);
            this.groupBox14.Controls.Add(this.label65);
            this.groupBox14.Controls.Add(this.runwayCenterLights);
            this.groupBox14.Controls.Add(this.runwayEdgeLights);
            componentResourceManager.ApplyResources(this.groupBox14, "groupBox14");
            this.groupBox14.Name = "groupBox14";
            this.groupBox14.TabStop = false;
            componentResourceManager.ApplyResources(this.label64, "label64");
            this.label64.Name = "label64";
            componentResourceManager.ApplyResources(this.runwayCenterRedLights, "runwayCenterRedLights");
            this.runwayCenterRedLights.Name = "runwayCenterRedLights";
            this.runwayCenterRedLights.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.label65, "label65");
            this.label65.Name = "label65";
            this.runwayCenterLights.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.runwayCenterLights.FormattingEnabled = true;
            componentResourceManager.ApplyResources(this.runwayCenterLights, "runwayCenterLights");
            this.runwayCenterLights.Name = "runwayCenterLights";
            this.runwayEdgeLights.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.runwayEdgeLights.FormattingEnabled = true;
            componentResourceManager.ApplyResources(this.runwayEdgeLights, "runwayEdgeLights");
            this.runwayEdgeLights.Name = "runwayEdgeLights";
            this.groupRunwayPrimaryApproachLights.Controls.Add(this.runwayPrimaryTouchdownLights);
            this.groupRunwayPrimaryApproachLights.Controls.Add(this.label66);
            this.groupRunwayPrimaryApproachLights.Controls.Add(this.runwayPrimaryREIL);
            this.groupRunwayPrimaryApproachLights.Controls.Add(this.runwayPrimaryStrobeCount);
            this.groupRunwayPrimaryApproachLights.Controls.Add(this.runwayPrimaryEndLights);
            this.groupRunwayPrimaryApproachLights.Controls.Add(this.label67);
            this.groupRunwayPrimaryApproachLights.Controls.Add(this.runwayPrimaryApproachLightsType);
            componentResourceManager.ApplyResources(this.groupRunwayPrimaryApproachLights, "groupRunwayPrimaryApproachLights");
            this.groupRunwayPrimaryApproachLights.Name = "groupRunwayPrimaryApproachLights";
            this.groupRunwayPrimaryApproachLights.TabStop = false;
            componentResourceManager.ApplyResources(this.runwayPrimaryTouchdownLights, "runwayPrimaryTouchdownLights");
            this.runwayPrimaryTouchdownLights.Name = "runwayPrimaryTouchdownLights";
            this.runwayPrimaryTouchdownLights.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.label66, "label66");
            this.label66.Name = "label66";
            componentResourceManager.ApplyResources(this.runwayPrimaryREIL, "runwayPrimaryREIL");
            this.runwayPrimaryREIL.Name = "runwayPrimaryREIL";
            this.runwayPrimaryREIL.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwayPrimaryStrobeCount, "runwayPrimaryStrobeCount");
            this.runwayPrimaryStrobeCount.Name = "runwayPrimaryStrobeCount";
            componentResourceManager.ApplyResources(this.runwayPrimaryEndLights, "runwayPrimaryEndLights");
            this.runwayPrimaryEndLights.Name = "runwayPrimaryEndLights";
            this.runwayPrimaryEndLights.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.label67, "label67");
            this.label67.Name = "label67";
            this.runwayPrimaryApproachLightsType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.runwayPrimaryApproachLightsType.FormattingEnabled = true;
            componentResourceManager.ApplyResources(this.runwayPrimaryApproachLightsType, "runwayPrimaryApproachLightsType");
            this.runwayPrimaryApproachLightsType.Name = "runwayPrimaryApproachLightsType";
            this.groupRunwaySecondaryApproachLights.Controls.Add(this.label63);
            this.groupRunwaySecondaryApproachLights.Controls.Add(this.label62);
            this.groupRunwaySecondaryApproachLights.Controls.Add(this.runwaySecondaryStrobeCount);
            this.groupRunwaySecondaryApproachLights.Controls.Add(this.runwaySecondaryTouchdownLights);
            this.groupRunwaySecondaryApproachLights.Controls.Add(this.runwaySecondaryREIL);
            this.groupRunwaySecondaryApproachLights.Controls.Add(this.runwaySecondaryEndLights);
            this.groupRunwaySecondaryApproachLights.Controls.Add(this.runwaySecondaryApproachLightsType);
            componentResourceManager.ApplyResources(this.groupRunwaySecondaryApproachLights, "groupRunwaySecondaryApproachLights");
            this.groupRunwaySecondaryApproachLights.Name = "groupRunwaySecondaryApproachLights";
            this.groupRunwaySecondaryApproachLights.TabStop = false;
            componentResourceManager.ApplyResources(this.label63, "label63");
            this.label63.Name = "label63";
            componentResourceManager.ApplyResources(this.label62, "label62");
            this.label62.Name = "label62";
            componentResourceManager.ApplyResources(this.runwaySecondaryStrobeCount, "runwaySecondaryStrobeCount");
            this.runwaySecondaryStrobeCount.Name = "runwaySecondaryStrobeCount";
            componentResourceManager.ApplyResources(this.runwaySecondaryTouchdownLights, "runwaySecondaryTouchdownLights");
            this.runwaySecondaryTouchdownLights.Name = "runwaySecondaryTouchdownLights";
            this.runwaySecondaryTouchdownLights.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwaySecondaryREIL, "runwaySecondaryREIL");
            this.runwaySecondaryREIL.Name = "runwaySecondaryREIL";
            this.runwaySecondaryREIL.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.runwaySecondaryEndLights, "runwaySecondaryEndLights");
            this.runwaySecondaryEndLights.Name = "runwaySecondaryEndLights";
            this.runwaySecondaryEndLights.UseVisualStyleBackColor = true;
            this.runwaySecondaryApproachLightsType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.runwaySecondaryApproachLightsType.FormattingEnabled = true;
            componentResourceManager.ApplyResources(this.runwaySecondaryApproachLightsType, "runwaySecondaryApproachLightsType");
            this.runwaySecondaryApproachLightsType.Name = "runwaySecondaryApproachLightsType";
            componentResourceManager.ApplyResources(this.gotRunwaySecondaryApproachLights, "gotRunwaySecondaryApproachLights");
            this.gotRunwaySecondaryApproachLights.Name = "gotRunwaySecondaryApproachLights";
            this.gotRunwaySecondaryApproachLights.UseVisualStyleBackColor = true;
            this.gotRunwaySecondaryApproachLights.CheckedChanged += new System.EventHandler(this.gotRunwaySecondaryApproachLights_CheckedChanged);
            componentResourceManager.ApplyResources(this.gotRunwayPrimaryApproachLights, "gotRunwayPrimaryApproachLights");
            this.gotRunwayPrimaryApproachLights.Name = "gotRunwayPrimaryApproachLights";
            this.gotRunwayPrimaryApproachLights.UseVisualStyleBackColor = true;
            this.gotRunwayPrimaryApproachLights.CheckedChanged += new System.EventHandler(this.gotRunwayPrimaryApproachLights_CheckedChanged);
            this.ilsProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ilsProperties.Controls.Add(this.dmeAltitudeLabel);
            this.ilsProperties.Controls.Add(this.glideSlopeAltitudeLabel);
            this.ilsProperties.Controls.Add(this.dmeAltitude);
            this.ilsProperties.Controls.Add(this.glideSlopeAltitude);
            this.ilsProperties.Controls.Add(this.ilsMagVar);
            this.ilsProperties.Controls.Add(this.ilsGlideSlopeGroup);
            this.ilsProperties.Controls.Add(this.ilsDmeGroup);
            this.ilsProperties.Controls.Add(this.ilsIsStock);
            this.ilsProperties.Controls.Add(this.label129);
            this.ilsProperties.Controls.Add(this.label128);
            this.ilsProperties.Controls.Add(this.ilsBeamWidth);
            this.ilsProperties.Controls.Add(this.ilsHasBackCourse);
            this.ilsProperties.Controls.Add(this.label126);
            this.ilsProperties.Controls.Add(this.label125);
            this.ilsProperties.Controls.Add(this.ilsRunwayNumber);
            this.ilsProperties.Controls.Add(this.ilsFrequency);
            this.ilsProperties.Controls.Add(this.ilsCatList);
            this.ilsProperties.Controls.Add(this.label121);
            this.ilsProperties.Controls.Add(this.label122);
            this.ilsProperties.Controls.Add(this.label123);
            this.ilsProperties.Controls.Add(this.label124);
            this.ilsProperties.Controls.Add(this.ilsHasDME);
            this.ilsProperties.Controls.Add(this.ilsHasGlideslope);
            this.ilsProperties.Controls.Add(this.ilsRange);
            this.ilsProperties.Controls.Add(this.ilsName);
            this.ilsProperties.Controls.Add(this.ilsIdent);
            this.ilsProperties.Controls.Add(this.ilsAirportIdent);
            componentResourceManager.ApplyResources(this.ilsProperties, "ilsProperties");
            this.ilsProperties.Name = "ilsProperties";
            componentResourceManager.ApplyResources(this.ilsMagVar, "ilsMagVar");
            this.ilsMagVar.Name = "ilsMagVar";
            this.ilsMagVar.ReadOnly = true;
            this.ilsGlideSlopeGroup.Controls.Add(this.label137);
            this.ilsGlideSlopeGroup.Controls.Add(this.ilsGlideSlopeLongitude);
            this.ilsGlideSlopeGroup.Controls.Add(this.ilsGlideSlopeAngle);
            this.ilsGlideSlopeGroup.Controls.Add(this.ilsGlideSlopeLatitude);
            this.ilsGlideSlopeGroup.Controls.Add(this.label135);
            this.ilsGlideSlopeGroup.Controls.Add(this.label136);
            componentResourceManager.ApplyResources(this.ilsGlideSlopeGroup, "ilsGlideSlopeGroup");
            this.ilsGlideSlopeGroup.Name = "ilsGlideSlopeGroup";
            this.ilsGlideSlopeGroup.TabStop = false;
            componentResourceManager.ApplyResources(this.label137, "label137");
            this.label137.Name = "label137";
            componentResourceManager.ApplyResources(this.ilsGlideSlopeLongitude, "ilsGlideSlopeLongitude");
            this.ilsGlideSlopeLongitude.Name = "ilsGlideSlopeLongitude";
            this.ilsGlideSlopeLongitude.ReadOnly = true;
            this.ilsGlideSlopeAngle.DecimalPlaces = 1;
            this.ilsGlideSlopeAngle.Increment = new decimal(new int[4] { 1, 0, 0, 65536 });
            componentResourceManager.ApplyResources(this.ilsGlideSlopeAngle, "ilsGlideSlopeAngle");
            this.ilsGlideSlopeAngle.Maximum = new decimal(new int[4] { 20, 0, 0, 0 });
            this.ilsGlideSlopeAngle.Minimum = new decimal(new int[4] { 1, 0, 0, 65536 });
            this.ilsGlideSlopeAngle.Name = "ilsGlideSlopeAngle";
            this.ilsGlideSlopeAngle.Value = new decimal(new int[4] { 3, 0, 0, 0 });
            componentResourceManager.ApplyResources(this.ilsGlideSlopeLatitude, "ilsGlideSlopeLatitude");
            this.ilsGlideSlopeLatitude.Name = "ilsGlideSlopeLatitude";
            this.ilsGlideSlopeLatitude.ReadOnly = true;
            componentResourceManager.ApplyResources(this.label135, "label135");
            this.label135.Name = "label135";
            componentResourceManager.ApplyResources(this.label136, "label136");
            this.label136.Name = "label136";
            this.ilsDmeGroup.Controls.Add(this.ilsDmeLongitude);
            this.ilsDmeGroup.Controls.Add(this.label134);
            this.ilsDmeGroup.Controls.Add(this.label130);
            this.ilsDmeGroup.Controls.Add(this.ilsDmeLatitude);
            componentResourceManager.ApplyResources(this.ilsDmeGroup, "ilsDmeGroup");
            this.ilsDmeGroup.Name = "ilsDmeGroup";
            this.ilsDmeGroup.TabStop = false;
            componentResourceManager.ApplyResources(this.ilsDmeLongitude, "ilsDmeLongitude");
            this.ilsDmeLongitude.Name = "ilsDmeLongitude";
            this.ilsDmeLongitude.ReadOnly = true;
            componentResourceManager.ApplyResources(this.label134, "label134");
            this.label134.Name = "label134";
            componentResourceManager.ApplyResources(this.label130, "label130");
            this.label130.Name = "label130";
            componentResourceManager.ApplyResources(this.ilsDmeLatitude, "ilsDmeLatitude");
            this.ilsDmeLatitude.Name = "ilsDmeLatitude";
            this.ilsDmeLatitude.ReadOnly = true;
            componentResourceManager.ApplyResources(this.ilsIsStock, "ilsIsStock");
            this.ilsIsStock.ForeColor = System.Drawing.Color.Red;
            this.ilsIsStock.Name = "ilsIsStock";
            componentResourceManager.ApplyResources(this.label129, "label129");
            this.label129.Name = "label129";
            componentResourceManager.ApplyResources(this.label128, "label128");
            this.label128.Name = "label128";
            this.ilsBeamWidth.DecimalPlaces = 1;
            this.ilsBeamWidth.Increment = new decimal(new int[4] { 1, 0, 0, 65536 });
            componentResourceManager.ApplyResources(this.ilsBeamWidth, "ilsBeamWidth");
            this.ilsBeamWidth.Maximum = new decimal(new int[4] { 20, 0, 0, 0 });
            this.ilsBeamWidth.Minimum = new decimal(new int[4] { 1, 0, 0, 65536 });
            this.ilsBeamWidth.Name = "ilsBeamWidth";
            this.ilsBeamWidth.Value = new decimal(new int[4] { 6, 0, 0, 0 });
            componentResourceManager.ApplyResources(this.ilsHasBackCourse, "ilsHasBackCourse");
            this.ilsHasBackCourse.Name = "ilsHasBackCourse";
            this.ilsHasBackCourse.UseVisualStyleBackColor = true;
            componentResourceManager.ApplyResources(this.label126, "label126");
            this.label126.Name = "label126";
            componentResourceManager.ApplyResources(this.label125, "label125");
            this.label125.Name = "label125";
            componentResourceManager.ApplyResources(this.ilsRunwayNumber, "ilsRunwayNumber");
            this.ilsRunwayNumber.Name = "ilsRunwayNumber";
            this.ilsRunwayNumber.ReadOnly = true;
            this.ilsFrequency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ilsFrequency.FormattingEnabled = true;
            this.ilsFrequency.Items.AddRange(new object[43] {
                componentResourceManager.GetString("ilsFrequency.Items"),
                componentResourceManager.GetString("ilsFrequency.Items1"),
                componentResourceManager.GetString("ilsFrequency.Items2"),
                componentResourceManager.GetString("ilsFrequency.Items3"),
                componentResourceManager.GetString("ilsFrequency.Items4"),
                componentResourceManager.GetString("ilsFrequency.Items5"),
                componentResourceManager.GetString("ilsFrequency.Items6"),
                componentResourceManager.GetString("ilsFrequency.Items7"),
                componentResourceManager.GetString("ilsFrequency.Items8"),
                componentResourceManager.GetString("ilsFrequency.Items9"),
                componentResourceManager.GetString("ilsFrequency.Items10"),
                componentResourceManager.GetString("ilsFrequency.Items11"),
                componentResourceManager.GetString("ilsFrequency.Items12"),
                componentResourceManager.GetString("ilsFrequency.Items13"),
                componentResourceManager.GetString("ilsFrequency.Items14"),
                componentResourceManager.GetString("ilsFrequency.Items15"),
                componentResourceManager.GetString("ilsFrequency.Items16"),
                componentResourceManager.GetString("ilsFrequency.Items17"),
                componentResourceManager.GetString("ilsFrequency.Items18"),
                componentResourceManager.GetString("ilsFrequency.Items19"),
                componentResourceManager.GetString("ilsFrequency.Items20"),
                componentResourceManager.GetString("ilsFrequency.Items21"),
                componentResourceManager.GetString("ilsFrequency.Items22"),
                componentResourceManager.GetString("ilsFrequency.Items23"),
                componentResourceManager.GetString("ilsFrequency.Items24"),
                componentResourceManager.GetString("ilsFrequency.Items25"),
                componentResourceManager.GetString("ilsFrequency.Items26"),
                componentResourceManager.GetString("ilsFrequency.Items27"),
                componentResourceManager.GetString("ilsFrequency.Items28"),
                componentResourceManager.GetString("ilsFrequency.Items29"),
                componentResourceManager.GetString("ilsFrequency.Items30"),
                componentResourceManager.GetString("ilsFrequency.Items31"),
                componentResourceManager.GetString("ilsFrequency.Items32"),
                componentResourceManager.GetString("ilsFrequency.Items33"),
                componentResourceManager.GetString("ilsFrequency.Items34"),
                componentResourceManager.GetString("ilsFrequency.Items35"),
                componentResourceManager.GetString("ilsFrequency.Items36"),
                componentResourceManager.GetString("ilsFrequency.Items37"),
                componentResourceManager.GetString("ilsFrequency.Items38"),
                componentResourceManager.GetString("ilsFrequency.Items39"),
                componentResourceManager.GetString("ilsFrequency.Items40"),
                componentResourceManager.GetString("ilsFrequency.Items41"),
                componentResourceManager.GetString("ilsFrequency.Items42")
            });
            componentResourceManager.ApplyResources(this.ilsFrequency, "ilsFrequency");
            this.ilsFrequency.Name = "ilsFrequency";
            this.ilsCatList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ilsCatList.FormattingEnabled = true;
            this.ilsCatList.Items.AddRange(new object[3] {
                componentResourceManager.GetString("ilsCatList.Items"),
                componentResourceManager.GetString("ilsCatList.Items1"),
                componentResourceManager.GetString("ilsCatList.Items2")
            });
            componentResourceManager.ApplyResources(this.ilsCatList, "ilsCatList");
            this.ilsCatList.Name = "ilsCatList";
            componentResourceManager.ApplyResources(this.label121, "label121");
            this.label121.Name = "label121";
            componentResourceManager.ApplyResources(this.label122, "label122");
            this.label122.Name = "label122";
            componentResourceManager.ApplyResources(this.label123, "label123");
            this.label123.Name = "label123";
            componentResourceManager.ApplyResources(this.label124, "label124");
            this.label124.Name = "label124";
            componentResourceManager.ApplyResources(this.ilsHasDME, "ilsHasDME");
            this.ilsHasDME.Name = "ilsHasDME";
            this.ilsHasDME.UseVisualStyleBackColor = true;
            this.ilsHasDME.CheckedChanged += new System.EventHandler(this.ilsHasDME_CheckedChanged);
            componentResourceManager.ApplyResources(this.ilsHasGlideslope, "ilsHasGlideslope");
            this.ilsHasGlideslope.Name = "ilsHasGlideslope";
            this.ilsHasGlideslope.UseVisualStyleBackColor = true;
            this.ilsHasGlideslope.CheckedChanged += new System.EventHandler(this.ilsHasGlideslope_CheckedChanged);
            this.ilsRange.DecimalPlaces = 1;
            this.ilsRange.Increment = new decimal(new int[4] { 1, 0, 0, 65536 });
            componentResourceManager.ApplyResources(this.ilsRange, "ilsRange");
            this.ilsRange.Maximum = new decimal(new int[4] { 30, 0, 0, 0 });
            this.ilsRange.Minimum = new decimal(new int[4] { 10, 0, 0, 0 });
            this.ilsRange.Name = "ilsRange";
            this.ilsRange.Value = new decimal(new int[4] { 27, 0, 0, 0 });
            this.ilsName.AcceptsTab = true;
            componentResourceManager.ApplyResources(this.ilsName, "ilsName");
            this.ilsName.Name = "ilsName";
            this.ilsName.ReadOnly = true;
            this.ilsIdent.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            componentResourceManager.ApplyResources(this.ilsIdent, "ilsIdent");
            this.ilsIdent.Name = "ilsIdent";
            componentResourceManager.ApplyResources(this.ilsAirportIdent, "ilsAirportIdent");
            this.ilsAirportIdent.Name = "ilsAirportIdent";
            this.ilsAirportIdent.ReadOnly = true;
            this.fuelTriggerProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerFlagsGroup);
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerJet5);
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerJet4);
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerJetB);
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerJetAP);
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerJetA1);
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerJetA);
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerJet);
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerMogas);
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerAv145);
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerAv130);
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerAv100);
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerAv087);
            this.fuelTriggerProperties.Controls.Add(this.fuelTriggerAv073);
            this.fuelTriggerProperties.Controls.Add(this.label148);
            this.fuelTriggerProperties.Controls.Add(this.label149);
            this.fuelTriggerProperties.Controls.Add(this.label150);
            this.fuelTriggerProperties.Controls.Add(this.label151);
            this.fuelTriggerProperties.Controls.Add(this.label152);
            this.fuelTriggerProperties.Controls.Add(this.label153);
            this.fuelTriggerProperties.Controls.Add(this.label154);
            this.fuelTriggerProperties.Controls.Add(this.label155);
            this.fuelTriggerProperties.Controls.Add(this.label156);
            this.fuelTriggerProperties.Controls.Add(this.label157);
            this.fuelTriggerProperties.Controls.Add(this.label158);
            this.fuelTriggerProperties.Controls.Add(this.label159);
            this.fuelTriggerProperties.Controls.Add(this.label160);
        }
    }
}
