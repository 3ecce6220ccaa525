namespace WelnoVex.AirportDesignEditor
{
    partial class SYRITIACommonPropertiesDialog
    { 
		private void InitializeComponentPart4() 
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SYRITIACommonPropertiesDialog));
			this.fuelTriggerProperties.Controls.Add(this.label147);
			this.fuelTriggerProperties.Controls.Add(this.fuelTriggerImageComplexity);
			resources.ApplyResources(this.fuelTriggerProperties, "fuelTriggerProperties");
			this.fuelTriggerProperties.Name = "fuelTriggerProperties";
			this.fuelTriggerProperties.Selected = false;
			this.fuelTriggerFlagsGroup.Controls.Add(this.fuelTriggerNoCrashDetectCheckBox);
			this.fuelTriggerFlagsGroup.Controls.Add(this.fuelTriggerNoShadowCheckBox);
			this.fuelTriggerFlagsGroup.Controls.Add(this.fuelTriggerNoAutogenSuppressCheckBox);
			this.fuelTriggerFlagsGroup.Controls.Add(this.fuelTriggerNoFogCheckBox);
			resources.ApplyResources(this.fuelTriggerFlagsGroup, "fuelTriggerFlagsGroup");
			this.fuelTriggerFlagsGroup.Name = "fuelTriggerFlagsGroup";
			this.fuelTriggerFlagsGroup.TabStop = false;
			resources.ApplyResources(this.fuelTriggerNoCrashDetectCheckBox, "fuelTriggerNoCrashDetectCheckBox");
			this.fuelTriggerNoCrashDetectCheckBox.Name = "fuelTriggerNoCrashDetectCheckBox";
			this.fuelTriggerNoCrashDetectCheckBox.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.fuelTriggerNoShadowCheckBox, "fuelTriggerNoShadowCheckBox");
			this.fuelTriggerNoShadowCheckBox.Name = "fuelTriggerNoShadowCheckBox";
			this.fuelTriggerNoShadowCheckBox.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.fuelTriggerNoAutogenSuppressCheckBox, "fuelTriggerNoAutogenSuppressCheckBox");
			this.fuelTriggerNoAutogenSuppressCheckBox.Name = "fuelTriggerNoAutogenSuppressCheckBox";
			this.fuelTriggerNoAutogenSuppressCheckBox.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.fuelTriggerNoFogCheckBox, "fuelTriggerNoFogCheckBox");
			this.fuelTriggerNoFogCheckBox.Name = "fuelTriggerNoFogCheckBox";
			this.fuelTriggerNoFogCheckBox.UseVisualStyleBackColor = true;
			this.fuelTriggerJet5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fuelTriggerJet5.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerJet5, "fuelTriggerJet5");
			this.fuelTriggerJet5.Name = "fuelTriggerJet5";
			this.fuelTriggerJet4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fuelTriggerJet4.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerJet4, "fuelTriggerJet4");
			this.fuelTriggerJet4.Name = "fuelTriggerJet4";
			this.fuelTriggerJetB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fuelTriggerJetB.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerJetB, "fuelTriggerJetB");
			this.fuelTriggerJetB.Name = "fuelTriggerJetB";
			this.fuelTriggerJetAP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fuelTriggerJetAP.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerJetAP, "fuelTriggerJetAP");
			this.fuelTriggerJetAP.Name = "fuelTriggerJetAP";
			this.fuelTriggerJetA1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fuelTriggerJetA1.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerJetA1, "fuelTriggerJetA1");
			this.fuelTriggerJetA1.Name = "fuelTriggerJetA1";
			this.fuelTriggerJetA.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fuelTriggerJetA.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerJetA, "fuelTriggerJetA");
			this.fuelTriggerJetA.Name = "fuelTriggerJetA";
			this.fuelTriggerJet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fuelTriggerJet.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerJet, "fuelTriggerJet");
			this.fuelTriggerJet.Name = "fuelTriggerJet";
			this.fuelTriggerMogas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fuelTriggerMogas.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerMogas, "fuelTriggerMogas");
			this.fuelTriggerMogas.Name = "fuelTriggerMogas";
			this.fuelTriggerAv145.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fuelTriggerAv145.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerAv145, "fuelTriggerAv145");
			this.fuelTriggerAv145.Name = "fuelTriggerAv145";
			this.fuelTriggerAv130.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fuelTriggerAv130.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerAv130, "fuelTriggerAv130");
			this.fuelTriggerAv130.Name = "fuelTriggerAv130";
			this.fuelTriggerAv100.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fuelTriggerAv100.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerAv100, "fuelTriggerAv100");
			this.fuelTriggerAv100.Name = "fuelTriggerAv100";
			this.fuelTriggerAv087.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fuelTriggerAv087.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerAv087, "fuelTriggerAv087");
			this.fuelTriggerAv087.Name = "fuelTriggerAv087";
			this.fuelTriggerAv073.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fuelTriggerAv073.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerAv073, "fuelTriggerAv073");
			this.fuelTriggerAv073.Name = "fuelTriggerAv073";
			resources.ApplyResources(this.label148, "label148");
			this.label148.Name = "label148";
			resources.ApplyResources(this.label149, "label149");
			this.label149.Name = "label149";
			resources.ApplyResources(this.label150, "label150");
			this.label150.Name = "label150";
			resources.ApplyResources(this.label151, "label151");
			this.label151.Name = "label151";
			resources.ApplyResources(this.label152, "label152");
			this.label152.Name = "label152";
			resources.ApplyResources(this.label153, "label153");
			this.label153.Name = "label153";
			resources.ApplyResources(this.label154, "label154");
			this.label154.Name = "label154";
			resources.ApplyResources(this.label155, "label155");
			this.label155.Name = "label155";
			resources.ApplyResources(this.label156, "label156");
			this.label156.Name = "label156";
			resources.ApplyResources(this.label157, "label157");
			this.label157.Name = "label157";
			resources.ApplyResources(this.label158, "label158");
			this.label158.Name = "label158";
			resources.ApplyResources(this.label159, "label159");
			this.label159.Name = "label159";
			resources.ApplyResources(this.label160, "label160");
			this.label160.Name = "label160";
			resources.ApplyResources(this.label147, "label147");
			this.label147.Name = "label147";
			this.fuelTriggerImageComplexity.FormattingEnabled = true;
			resources.ApplyResources(this.fuelTriggerImageComplexity, "fuelTriggerImageComplexity");
			this.fuelTriggerImageComplexity.Name = "fuelTriggerImageComplexity";
			this.windsockProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.windsockProperties.Controls.Add(this.windsockFlagsGroup);
			this.windsockProperties.Controls.Add(this.sockUnits);
			this.windsockProperties.Controls.Add(this.poleUnits);
			this.windsockProperties.Controls.Add(this.label144);
			this.windsockProperties.Controls.Add(this.windsockSockLength);
			this.windsockProperties.Controls.Add(this.label143);
			this.windsockProperties.Controls.Add(this.windsockPoleHeight);
			this.windsockProperties.Controls.Add(this.windsockLighted);
			this.windsockProperties.Controls.Add(this.label142);
			this.windsockProperties.Controls.Add(this.label141);
			this.windsockProperties.Controls.Add(this.groupBox6);
			this.windsockProperties.Controls.Add(this.windsockSockColorPicker);
			this.windsockProperties.Controls.Add(this.windsockPoleColorPicker);
			resources.ApplyResources(this.windsockProperties, "windsockProperties");
			this.windsockProperties.Name = "windsockProperties";
			this.windsockProperties.Selected = false;
			this.windsockFlagsGroup.Controls.Add(this.windsockNoShadowCheckBox);
			this.windsockFlagsGroup.Controls.Add(this.windsockNoFogCheckBox);
			this.windsockFlagsGroup.Controls.Add(this.windsockNoCrashDetectCheckBox);
			this.windsockFlagsGroup.Controls.Add(this.windsockNoAutogenSuppressCheckBox);
			resources.ApplyResources(this.windsockFlagsGroup, "windsockFlagsGroup");
			this.windsockFlagsGroup.Name = "windsockFlagsGroup";
			this.windsockFlagsGroup.TabStop = false;
			resources.ApplyResources(this.windsockNoShadowCheckBox, "windsockNoShadowCheckBox");
			this.windsockNoShadowCheckBox.Name = "windsockNoShadowCheckBox";
			this.windsockNoShadowCheckBox.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.windsockNoFogCheckBox, "windsockNoFogCheckBox");
			this.windsockNoFogCheckBox.Name = "windsockNoFogCheckBox";
			this.windsockNoFogCheckBox.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.windsockNoCrashDetectCheckBox, "windsockNoCrashDetectCheckBox");
			this.windsockNoCrashDetectCheckBox.Name = "windsockNoCrashDetectCheckBox";
			this.windsockNoCrashDetectCheckBox.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.windsockNoAutogenSuppressCheckBox, "windsockNoAutogenSuppressCheckBox");
			this.windsockNoAutogenSuppressCheckBox.Name = "windsockNoAutogenSuppressCheckBox";
			this.windsockNoAutogenSuppressCheckBox.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.sockUnits, "sockUnits");
			this.sockUnits.Name = "sockUnits";
			resources.ApplyResources(this.poleUnits, "poleUnits");
			this.poleUnits.Name = "poleUnits";
			resources.ApplyResources(this.label144, "label144");
			this.label144.Name = "label144";
			this.windsockSockLength.DecimalPlaces = 1;
			this.windsockSockLength.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.windsockSockLength, "windsockSockLength");
			this.windsockSockLength.Maximum = new decimal(new int[] {
            20,
            0,
            0,
            0});
			this.windsockSockLength.Minimum = new decimal(new int[] {
            5,
            0,
            0,
            65536});
			this.windsockSockLength.Name = "windsockSockLength";
			this.windsockSockLength.Value = new decimal(new int[] {
            5,
            0,
            0,
            65536});
			resources.ApplyResources(this.label143, "label143");
			this.label143.Name = "label143";
			this.windsockPoleHeight.DecimalPlaces = 1;
			this.windsockPoleHeight.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.windsockPoleHeight, "windsockPoleHeight");
			this.windsockPoleHeight.Maximum = new decimal(new int[] {
            20,
            0,
            0,
            0});
			this.windsockPoleHeight.Minimum = new decimal(new int[] {
            5,
            0,
            0,
            65536});
			this.windsockPoleHeight.Name = "windsockPoleHeight";
			this.windsockPoleHeight.Value = new decimal(new int[] {
            5,
            0,
            0,
            65536});
			resources.ApplyResources(this.windsockLighted, "windsockLighted");
			this.windsockLighted.Name = "windsockLighted";
			this.windsockLighted.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.label142, "label142");
			this.label142.Name = "label142";
			resources.ApplyResources(this.label141, "label141");
			this.label141.Name = "label141";
			this.groupBox6.Controls.Add(this.label138);
			this.groupBox6.Controls.Add(this.label139);
			this.groupBox6.Controls.Add(this.windsockImageComplexity);
			this.groupBox6.Controls.Add(this.windsockBank);
			this.groupBox6.Controls.Add(this.label140);
			this.groupBox6.Controls.Add(this.windsockPitch);
			this.groupBox6.Controls.Add(this.windsockIsAgl);
			resources.ApplyResources(this.groupBox6, "groupBox6");
			this.groupBox6.Name = "groupBox6";
			this.groupBox6.TabStop = false;
			resources.ApplyResources(this.label138, "label138");
			this.label138.Name = "label138";
			resources.ApplyResources(this.label139, "label139");
			this.label139.Name = "label139";
			this.windsockImageComplexity.FormattingEnabled = true;
			resources.ApplyResources(this.windsockImageComplexity, "windsockImageComplexity");
			this.windsockImageComplexity.Name = "windsockImageComplexity";
			this.windsockBank.DecimalPlaces = 1;
			this.windsockBank.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.windsockBank, "windsockBank");
			this.windsockBank.Maximum = new decimal(new int[] {
            3599,
            0,
            0,
            65536});
			this.windsockBank.Name = "windsockBank";
			resources.ApplyResources(this.label140, "label140");
			this.label140.Name = "label140";
			this.windsockPitch.DecimalPlaces = 1;
			this.windsockPitch.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.windsockPitch, "windsockPitch");
			this.windsockPitch.Maximum = new decimal(new int[] {
            3599,
            0,
            0,
            65536});
			this.windsockPitch.Name = "windsockPitch";
			resources.ApplyResources(this.windsockIsAgl, "windsockIsAgl");
			this.windsockIsAgl.Name = "windsockIsAgl";
			this.windsockIsAgl.UseVisualStyleBackColor = true;
			this.windsockSockColorPicker.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.windsockSockColorPicker.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.windsockSockColorPicker.FormattingEnabled = true;
			this.windsockSockColorPicker.Items = null;
			resources.ApplyResources(this.windsockSockColorPicker, "windsockSockColorPicker");
			this.windsockSockColorPicker.Name = "windsockSockColorPicker";
			this.windsockPoleColorPicker.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.windsockPoleColorPicker.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.windsockPoleColorPicker.FormattingEnabled = true;
			this.windsockPoleColorPicker.Items = null;
			resources.ApplyResources(this.windsockPoleColorPicker, "windsockPoleColorPicker");
			this.windsockPoleColorPicker.Name = "windsockPoleColorPicker";
			this.servicesProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.servicesProperties.Controls.Add(this.jet5);
			this.servicesProperties.Controls.Add(this.jet4);
			this.servicesProperties.Controls.Add(this.jetb);
			this.servicesProperties.Controls.Add(this.jetap);
			this.servicesProperties.Controls.Add(this.jeta1);
			this.servicesProperties.Controls.Add(this.jeta);
			this.servicesProperties.Controls.Add(this.jet);
			this.servicesProperties.Controls.Add(this.mogas);
			this.servicesProperties.Controls.Add(this.av145);
			this.servicesProperties.Controls.Add(this.av130);
			this.servicesProperties.Controls.Add(this.av100);
			this.servicesProperties.Controls.Add(this.av087);
			this.servicesProperties.Controls.Add(this.av073);
			this.servicesProperties.Controls.Add(this.label33);
			this.servicesProperties.Controls.Add(this.label32);
			this.servicesProperties.Controls.Add(this.label31);
			this.servicesProperties.Controls.Add(this.label30);
			this.servicesProperties.Controls.Add(this.label29);
			this.servicesProperties.Controls.Add(this.label28);
			this.servicesProperties.Controls.Add(this.label27);
			this.servicesProperties.Controls.Add(this.label26);
			this.servicesProperties.Controls.Add(this.label25);
			this.servicesProperties.Controls.Add(this.label24);
			this.servicesProperties.Controls.Add(this.label23);
			this.servicesProperties.Controls.Add(this.label22);
			this.servicesProperties.Controls.Add(this.label21);
			resources.ApplyResources(this.servicesProperties, "servicesProperties");
			this.servicesProperties.Name = "servicesProperties";
			this.servicesProperties.Selected = false;
			this.jet5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.jet5.FormattingEnabled = true;
			resources.ApplyResources(this.jet5, "jet5");
			this.jet5.Name = "jet5";
			this.jet4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.jet4.FormattingEnabled = true;
			resources.ApplyResources(this.jet4, "jet4");
			this.jet4.Name = "jet4";
			this.jetb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.jetb.FormattingEnabled = true;
			resources.ApplyResources(this.jetb, "jetb");
			this.jetb.Name = "jetb";
			this.jetap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.jetap.FormattingEnabled = true;
			resources.ApplyResources(this.jetap, "jetap");
			this.jetap.Name = "jetap";
			this.jeta1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.jeta1.FormattingEnabled = true;
			resources.ApplyResources(this.jeta1, "jeta1");
			this.jeta1.Name = "jeta1";
			this.jeta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.jeta.FormattingEnabled = true;
			resources.ApplyResources(this.jeta, "jeta");
			this.jeta.Name = "jeta";
			this.jet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.jet.FormattingEnabled = true;
			resources.ApplyResources(this.jet, "jet");
			this.jet.Name = "jet";
			this.mogas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.mogas.FormattingEnabled = true;
			resources.ApplyResources(this.mogas, "mogas");
			this.mogas.Name = "mogas";
			this.av145.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.av145.FormattingEnabled = true;
			resources.ApplyResources(this.av145, "av145");
			this.av145.Name = "av145";
			this.av130.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.av130.FormattingEnabled = true;
			resources.ApplyResources(this.av130, "av130");
			this.av130.Name = "av130";
			this.av100.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.av100.FormattingEnabled = true;
			resources.ApplyResources(this.av100, "av100");
			this.av100.Name = "av100";
			this.av087.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.av087.FormattingEnabled = true;
			resources.ApplyResources(this.av087, "av087");
			this.av087.Name = "av087";
			this.av073.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.av073.FormattingEnabled = true;
			resources.ApplyResources(this.av073, "av073");
			this.av073.Name = "av073";
			resources.ApplyResources(this.label33, "label33");
			this.label33.Name = "label33";
			resources.ApplyResources(this.label32, "label32");
			this.label32.Name = "label32";
			resources.ApplyResources(this.label31, "label31");
			this.label31.Name = "label31";
			resources.ApplyResources(this.label30, "label30");
			this.label30.Name = "label30";
			resources.ApplyResources(this.label29, "label29");
			this.label29.Name = "label29";
			resources.ApplyResources(this.label28, "label28");
			this.label28.Name = "label28";
			resources.ApplyResources(this.label27, "label27");
			this.label27.Name = "label27";
			resources.ApplyResources(this.label26, "label26");
			this.label26.Name = "label26";
			resources.ApplyResources(this.label25, "label25");
			this.label25.Name = "label25";
			resources.ApplyResources(this.label24, "label24");
			this.label24.Name = "label24";
			resources.ApplyResources(this.label23, "label23");
			this.label23.Name = "label23";
			resources.ApplyResources(this.label22, "label22");
			this.label22.Name = "label22";
			resources.ApplyResources(this.label21, "label21");
			this.label21.Name = "label21";
			this.deleteAirport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.deleteAirport.Controls.Add(this.deleteRunways);
			this.deleteAirport.Controls.Add(this.deleteHelipads);
			this.deleteAirport.Controls.Add(this.deleteFrequencies);
			this.deleteAirport.Controls.Add(this.deleteAprons);
			this.deleteAirport.Controls.Add(this.deleteApronLights);
			this.deleteAirport.Controls.Add(this.deleteStarts);
			this.deleteAirport.Controls.Add(this.deleteTaxiways);
			this.deleteAirport.Controls.Add(this.deleteBlastFences);
			this.deleteAirport.Controls.Add(this.deleteJetways);
			this.deleteAirport.Controls.Add(this.deleteControlTowers);
			this.deleteAirport.Controls.Add(this.deleteBoundaryFences);
			this.deleteAirport.Controls.Add(this.deleteApproaches);
			resources.ApplyResources(this.deleteAirport, "deleteAirport");
			this.deleteAirport.Name = "deleteAirport";
			this.deleteAirport.Selected = false;
			resources.ApplyResources(this.deleteRunways, "deleteRunways");
			this.deleteRunways.Name = "deleteRunways";
			this.deleteRunways.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.deleteHelipads, "deleteHelipads");
			this.deleteHelipads.Name = "deleteHelipads";
			this.deleteHelipads.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.deleteFrequencies, "deleteFrequencies");
			this.deleteFrequencies.Name = "deleteFrequencies";
			this.deleteFrequencies.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.deleteAprons, "deleteAprons");
			this.deleteAprons.Name = "deleteAprons";
			this.deleteAprons.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.deleteApronLights, "deleteApronLights");
			this.deleteApronLights.Name = "deleteApronLights";
			this.deleteApronLights.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.deleteStarts, "deleteStarts");
			this.deleteStarts.Name = "deleteStarts";
			this.deleteStarts.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.deleteTaxiways, "deleteTaxiways");
			this.deleteTaxiways.Name = "deleteTaxiways";
			this.deleteTaxiways.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.deleteBlastFences, "deleteBlastFences");
			this.deleteBlastFences.Name = "deleteBlastFences";
			this.deleteBlastFences.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.deleteJetways, "deleteJetways");
			this.deleteJetways.Name = "deleteJetways";
			this.deleteJetways.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.deleteControlTowers, "deleteControlTowers");
			this.deleteControlTowers.Name = "deleteControlTowers";
			this.deleteControlTowers.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.deleteBoundaryFences, "deleteBoundaryFences");
			this.deleteBoundaryFences.Name = "deleteBoundaryFences";
			this.deleteBoundaryFences.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.deleteApproaches, "deleteApproaches");
			this.deleteApproaches.Name = "deleteApproaches";
			this.deleteApproaches.UseVisualStyleBackColor = true;
			this.runwaySecondaryProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.runwaySecondaryProperties.Controls.Add(this.runwaySecondaryLandingClosed);
			this.runwaySecondaryProperties.Controls.Add(this.runwaySecondaryTakeOffClosed);
			this.runwaySecondaryProperties.Controls.Add(this.gotRunwaySecondaryLeftVasi);
			this.runwaySecondaryProperties.Controls.Add(this.gotRunwaySecondaryRightVasi);
			this.runwaySecondaryProperties.Controls.Add(this.gotRunwaySecondaryOffsetThreshold);
			this.runwaySecondaryProperties.Controls.Add(this.gotRunwaySecondaryExtension);
			this.runwaySecondaryProperties.Controls.Add(this.groupRunwaySecondaryRightVasi);
			this.runwaySecondaryProperties.Controls.Add(this.groupRunwaySecondaryOffsetThreshold);
			this.runwaySecondaryProperties.Controls.Add(this.groupRunwaySecondaryLeftVasi);
			this.runwaySecondaryProperties.Controls.Add(this.groupRunwaySecondaryExtension);
			resources.ApplyResources(this.runwaySecondaryProperties, "runwaySecondaryProperties");
			this.runwaySecondaryProperties.Name = "runwaySecondaryProperties";
			this.runwaySecondaryProperties.Selected = false;
			resources.ApplyResources(this.runwaySecondaryLandingClosed, "runwaySecondaryLandingClosed");
			this.runwaySecondaryLandingClosed.Name = "runwaySecondaryLandingClosed";
			this.runwaySecondaryLandingClosed.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.runwaySecondaryTakeOffClosed, "runwaySecondaryTakeOffClosed");
			this.runwaySecondaryTakeOffClosed.Name = "runwaySecondaryTakeOffClosed";
			this.runwaySecondaryTakeOffClosed.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.gotRunwaySecondaryLeftVasi, "gotRunwaySecondaryLeftVasi");
			this.gotRunwaySecondaryLeftVasi.Name = "gotRunwaySecondaryLeftVasi";
			this.gotRunwaySecondaryLeftVasi.UseVisualStyleBackColor = true;
			this.gotRunwaySecondaryLeftVasi.CheckedChanged += new System.EventHandler(this.gotRunwaySecondaryLeftVasi_CheckedChanged);
			resources.ApplyResources(this.gotRunwaySecondaryRightVasi, "gotRunwaySecondaryRightVasi");
			this.gotRunwaySecondaryRightVasi.Cursor = System.Windows.Forms.Cursors.Default;
			this.gotRunwaySecondaryRightVasi.Name = "gotRunwaySecondaryRightVasi";
			this.gotRunwaySecondaryRightVasi.UseVisualStyleBackColor = true;
			this.gotRunwaySecondaryRightVasi.CheckedChanged += new System.EventHandler(this.gotRunwaySecondaryRightVasi_CheckedChanged);
			resources.ApplyResources(this.gotRunwaySecondaryOffsetThreshold, "gotRunwaySecondaryOffsetThreshold");
			this.gotRunwaySecondaryOffsetThreshold.Name = "gotRunwaySecondaryOffsetThreshold";
			this.gotRunwaySecondaryOffsetThreshold.UseVisualStyleBackColor = true;
			this.gotRunwaySecondaryOffsetThreshold.CheckedChanged += new System.EventHandler(this.gotRunwaySecondaryOffsetThreshold_CheckedChanged);
			resources.ApplyResources(this.gotRunwaySecondaryExtension, "gotRunwaySecondaryExtension");
			this.gotRunwaySecondaryExtension.Name = "gotRunwaySecondaryExtension";
			this.gotRunwaySecondaryExtension.UseVisualStyleBackColor = true;
			this.gotRunwaySecondaryExtension.CheckedChanged += new System.EventHandler(this.gotRunwaySecondaryOverrun_CheckedChanged);
			this.groupRunwaySecondaryRightVasi.Controls.Add(this.label90);
			this.groupRunwaySecondaryRightVasi.Controls.Add(this.label91);
			this.groupRunwaySecondaryRightVasi.Controls.Add(this.label92);
			this.groupRunwaySecondaryRightVasi.Controls.Add(this.label93);
			this.groupRunwaySecondaryRightVasi.Controls.Add(this.label94);
			this.groupRunwaySecondaryRightVasi.Controls.Add(this.runwaySecondaryRightVasiPitch);
			this.groupRunwaySecondaryRightVasi.Controls.Add(this.runwaySecondaryRightVasiSpacing);
			this.groupRunwaySecondaryRightVasi.Controls.Add(this.runwaySecondaryRightVasiBiasZ);
			this.groupRunwaySecondaryRightVasi.Controls.Add(this.runwaySecondaryRightVasiBiasX);
			this.groupRunwaySecondaryRightVasi.Controls.Add(this.runwaySecondaryRightVasiType);
			resources.ApplyResources(this.groupRunwaySecondaryRightVasi, "groupRunwaySecondaryRightVasi");
			this.groupRunwaySecondaryRightVasi.Name = "groupRunwaySecondaryRightVasi";
			this.groupRunwaySecondaryRightVasi.TabStop = false;
			resources.ApplyResources(this.label90, "label90");
			this.label90.Name = "label90";
			resources.ApplyResources(this.label91, "label91");
			this.label91.Name = "label91";
			resources.ApplyResources(this.label92, "label92");
			this.label92.Name = "label92";
			resources.ApplyResources(this.label93, "label93");
			this.label93.Name = "label93";
			resources.ApplyResources(this.label94, "label94");
			this.label94.Name = "label94";
			this.runwaySecondaryRightVasiPitch.DecimalPlaces = 2;
			this.runwaySecondaryRightVasiPitch.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
			resources.ApplyResources(this.runwaySecondaryRightVasiPitch, "runwaySecondaryRightVasiPitch");
			this.runwaySecondaryRightVasiPitch.Maximum = new decimal(new int[] {
            10,
            0,
            0,
            0});
			this.runwaySecondaryRightVasiPitch.Name = "runwaySecondaryRightVasiPitch";
			this.runwaySecondaryRightVasiPitch.Value = new decimal(new int[] {
            3,
            0,
            0,
            0});
			this.runwaySecondaryRightVasiSpacing.DecimalPlaces = 1;
			this.runwaySecondaryRightVasiSpacing.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwaySecondaryRightVasiSpacing, "runwaySecondaryRightVasiSpacing");
			this.runwaySecondaryRightVasiSpacing.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
			this.runwaySecondaryRightVasiSpacing.Name = "runwaySecondaryRightVasiSpacing";
			this.runwaySecondaryRightVasiBiasZ.DecimalPlaces = 1;
			this.runwaySecondaryRightVasiBiasZ.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwaySecondaryRightVasiBiasZ, "runwaySecondaryRightVasiBiasZ");
			this.runwaySecondaryRightVasiBiasZ.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
			this.runwaySecondaryRightVasiBiasZ.Minimum = new decimal(new int[] {
            100000,
            0,
            0,
            -2147483648});
			this.runwaySecondaryRightVasiBiasZ.Name = "runwaySecondaryRightVasiBiasZ";
			this.runwaySecondaryRightVasiBiasZ.ValueChanged += new System.EventHandler(this.onRunwayVasiBiasValueChanged);
			this.runwaySecondaryRightVasiBiasX.DecimalPlaces = 1;
			this.runwaySecondaryRightVasiBiasX.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwaySecondaryRightVasiBiasX, "runwaySecondaryRightVasiBiasX");
			this.runwaySecondaryRightVasiBiasX.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
			this.runwaySecondaryRightVasiBiasX.Minimum = new decimal(new int[] {
            100000,
            0,
            0,
            -2147483648});
			this.runwaySecondaryRightVasiBiasX.Name = "runwaySecondaryRightVasiBiasX";
			this.runwaySecondaryRightVasiBiasX.ValueChanged += new System.EventHandler(this.onRunwayVasiBiasValueChanged);
			this.runwaySecondaryRightVasiType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.runwaySecondaryRightVasiType.FormattingEnabled = true;
			resources.ApplyResources(this.runwaySecondaryRightVasiType, "runwaySecondaryRightVasiType");
			this.runwaySecondaryRightVasiType.Name = "runwaySecondaryRightVasiType";
			this.groupRunwaySecondaryOffsetThreshold.Controls.Add(this.label95);
			this.groupRunwaySecondaryOffsetThreshold.Controls.Add(this.runwaySecondaryOffsetThresholdLengthUnits);
			this.groupRunwaySecondaryOffsetThreshold.Controls.Add(this.runwaySecondaryOffsetThresholdLength);
			resources.ApplyResources(this.groupRunwaySecondaryOffsetThreshold, "groupRunwaySecondaryOffsetThreshold");
			this.groupRunwaySecondaryOffsetThreshold.Name = "groupRunwaySecondaryOffsetThreshold";
			this.groupRunwaySecondaryOffsetThreshold.TabStop = false;
			resources.ApplyResources(this.label95, "label95");
			this.label95.Name = "label95";
			resources.ApplyResources(this.runwaySecondaryOffsetThresholdLengthUnits, "runwaySecondaryOffsetThresholdLengthUnits");
			this.runwaySecondaryOffsetThresholdLengthUnits.Name = "runwaySecondaryOffsetThresholdLengthUnits";
			this.runwaySecondaryOffsetThresholdLength.DecimalPlaces = 1;
			this.runwaySecondaryOffsetThresholdLength.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwaySecondaryOffsetThresholdLength, "runwaySecondaryOffsetThresholdLength");
			this.runwaySecondaryOffsetThresholdLength.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
			this.runwaySecondaryOffsetThresholdLength.Name = "runwaySecondaryOffsetThresholdLength";
			this.groupRunwaySecondaryLeftVasi.Controls.Add(this.label100);
			this.groupRunwaySecondaryLeftVasi.Controls.Add(this.label101);
			this.groupRunwaySecondaryLeftVasi.Controls.Add(this.label102);
			this.groupRunwaySecondaryLeftVasi.Controls.Add(this.label103);
			this.groupRunwaySecondaryLeftVasi.Controls.Add(this.label104);
			this.groupRunwaySecondaryLeftVasi.Controls.Add(this.runwaySecondaryLeftVasiPitch);
			this.groupRunwaySecondaryLeftVasi.Controls.Add(this.runwaySecondaryLeftVasiSpacing);
			this.groupRunwaySecondaryLeftVasi.Controls.Add(this.runwaySecondaryLeftVasiBiasZ);
			this.groupRunwaySecondaryLeftVasi.Controls.Add(this.runwaySecondaryLeftVasiBiasX);
			this.groupRunwaySecondaryLeftVasi.Controls.Add(this.runwaySecondaryLeftVasiType);
			resources.ApplyResources(this.groupRunwaySecondaryLeftVasi, "groupRunwaySecondaryLeftVasi");
			this.groupRunwaySecondaryLeftVasi.Name = "groupRunwaySecondaryLeftVasi";
			this.groupRunwaySecondaryLeftVasi.TabStop = false;
			resources.ApplyResources(this.label100, "label100");
			this.label100.Name = "label100";
			resources.ApplyResources(this.label101, "label101");
			this.label101.Name = "label101";
			resources.ApplyResources(this.label102, "label102");
			this.label102.Name = "label102";
			resources.ApplyResources(this.label103, "label103");
			this.label103.Name = "label103";
			resources.ApplyResources(this.label104, "label104");
			this.label104.Name = "label104";
			this.runwaySecondaryLeftVasiPitch.DecimalPlaces = 2;
			this.runwaySecondaryLeftVasiPitch.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
			resources.ApplyResources(this.runwaySecondaryLeftVasiPitch, "runwaySecondaryLeftVasiPitch");
			this.runwaySecondaryLeftVasiPitch.Maximum = new decimal(new int[] {
            10,
            0,
            0,
            0});
			this.runwaySecondaryLeftVasiPitch.Name = "runwaySecondaryLeftVasiPitch";
			this.runwaySecondaryLeftVasiPitch.Value = new decimal(new int[] {
            3,
            0,
            0,
            0});
			this.runwaySecondaryLeftVasiSpacing.DecimalPlaces = 1;
			this.runwaySecondaryLeftVasiSpacing.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwaySecondaryLeftVasiSpacing, "runwaySecondaryLeftVasiSpacing");
			this.runwaySecondaryLeftVasiSpacing.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
			this.runwaySecondaryLeftVasiSpacing.Name = "runwaySecondaryLeftVasiSpacing";
			this.runwaySecondaryLeftVasiBiasZ.DecimalPlaces = 1;
			this.runwaySecondaryLeftVasiBiasZ.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwaySecondaryLeftVasiBiasZ, "runwaySecondaryLeftVasiBiasZ");
			this.runwaySecondaryLeftVasiBiasZ.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
			this.runwaySecondaryLeftVasiBiasZ.Minimum = new decimal(new int[] {
            100000,
            0,
            0,
            -2147483648});
			this.runwaySecondaryLeftVasiBiasZ.Name = "runwaySecondaryLeftVasiBiasZ";
			this.runwaySecondaryLeftVasiBiasZ.ValueChanged += new System.EventHandler(this.onRunwayVasiBiasValueChanged);
			this.runwaySecondaryLeftVasiBiasX.DecimalPlaces = 1;
			this.runwaySecondaryLeftVasiBiasX.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwaySecondaryLeftVasiBiasX, "runwaySecondaryLeftVasiBiasX");
			this.runwaySecondaryLeftVasiBiasX.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
			this.runwaySecondaryLeftVasiBiasX.Minimum = new decimal(new int[] {
            100000,
            0,
            0,
            -2147483648});
			this.runwaySecondaryLeftVasiBiasX.Name = "runwaySecondaryLeftVasiBiasX";
			this.runwaySecondaryLeftVasiBiasX.ValueChanged += new System.EventHandler(this.onRunwayVasiBiasValueChanged);
			this.runwaySecondaryLeftVasiType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.runwaySecondaryLeftVasiType.FormattingEnabled = true;
			resources.ApplyResources(this.runwaySecondaryLeftVasiType, "runwaySecondaryLeftVasiType");
			this.runwaySecondaryLeftVasiType.Name = "runwaySecondaryLeftVasiType";
			this.groupRunwaySecondaryExtension.Controls.Add(this.runwaySecondaryOverrunSelected);
			this.groupRunwaySecondaryExtension.Controls.Add(this.runwaySecondaryBlastpadSelected);
			this.groupRunwaySecondaryExtension.Controls.Add(this.label105);
			this.groupRunwaySecondaryExtension.Controls.Add(this.runwaySecondaryOverrunLengthUnits);
			this.groupRunwaySecondaryExtension.Controls.Add(this.runwaySecondaryOverrunLength);
			resources.ApplyResources(this.groupRunwaySecondaryExtension, "groupRunwaySecondaryExtension");
			this.groupRunwaySecondaryExtension.Name = "groupRunwaySecondaryExtension";
			this.groupRunwaySecondaryExtension.TabStop = false;
			resources.ApplyResources(this.runwaySecondaryOverrunSelected, "runwaySecondaryOverrunSelected");
			this.runwaySecondaryOverrunSelected.Name = "runwaySecondaryOverrunSelected";
			this.runwaySecondaryOverrunSelected.TabStop = true;
			this.runwaySecondaryOverrunSelected.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.runwaySecondaryBlastpadSelected, "runwaySecondaryBlastpadSelected");
			this.runwaySecondaryBlastpadSelected.Name = "runwaySecondaryBlastpadSelected";
			this.runwaySecondaryBlastpadSelected.TabStop = true;
			this.runwaySecondaryBlastpadSelected.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.label105, "label105");
			this.label105.Name = "label105";
			resources.ApplyResources(this.runwaySecondaryOverrunLengthUnits, "runwaySecondaryOverrunLengthUnits");
			this.runwaySecondaryOverrunLengthUnits.Name = "runwaySecondaryOverrunLengthUnits";
			this.runwaySecondaryOverrunLength.DecimalPlaces = 1;
			this.runwaySecondaryOverrunLength.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwaySecondaryOverrunLength, "runwaySecondaryOverrunLength");
			this.runwaySecondaryOverrunLength.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
			this.runwaySecondaryOverrunLength.Name = "runwaySecondaryOverrunLength";
			this.runwayPatternProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.runwayPatternProperties.Controls.Add(this.runwayPatternAltitudeUnits);
			this.runwayPatternProperties.Controls.Add(this.groupBox11);
			this.runwayPatternProperties.Controls.Add(this.groupBox10);
			this.runwayPatternProperties.Controls.Add(this.label61);
			this.runwayPatternProperties.Controls.Add(this.runwayPatternAltituce);
			resources.ApplyResources(this.runwayPatternProperties, "runwayPatternProperties");
			this.runwayPatternProperties.Name = "runwayPatternProperties";
			this.runwayPatternProperties.Selected = false;
			resources.ApplyResources(this.runwayPatternAltitudeUnits, "runwayPatternAltitudeUnits");
			this.runwayPatternAltitudeUnits.Name = "runwayPatternAltitudeUnits";
			this.groupBox11.Controls.Add(this.runwaySecondaryLanding);
			this.groupBox11.Controls.Add(this.runwaySecondaryTakeoff);
			this.groupBox11.Controls.Add(this.runwaySecondaryPattern);
			this.groupBox11.Controls.Add(this.label60);
			this.groupBox11.Controls.Add(this.label58);
			this.groupBox11.Controls.Add(this.label59);
			resources.ApplyResources(this.groupBox11, "groupBox11");
			this.groupBox11.Name = "groupBox11";
			this.groupBox11.TabStop = false;
			this.runwaySecondaryLanding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.runwaySecondaryLanding.FormattingEnabled = true;
			resources.ApplyResources(this.runwaySecondaryLanding, "runwaySecondaryLanding");
			this.runwaySecondaryLanding.Name = "runwaySecondaryLanding";
			this.runwaySecondaryTakeoff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.runwaySecondaryTakeoff.FormattingEnabled = true;
			resources.ApplyResources(this.runwaySecondaryTakeoff, "runwaySecondaryTakeoff");
			this.runwaySecondaryTakeoff.Name = "runwaySecondaryTakeoff";
			this.runwaySecondaryPattern.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.runwaySecondaryPattern.FormattingEnabled = true;
			resources.ApplyResources(this.runwaySecondaryPattern, "runwaySecondaryPattern");
			this.runwaySecondaryPattern.Name = "runwaySecondaryPattern";
			resources.ApplyResources(this.label60, "label60");
			this.label60.Name = "label60";
			resources.ApplyResources(this.label58, "label58");
			this.label58.Name = "label58";
			resources.ApplyResources(this.label59, "label59");
			this.label59.Name = "label59";
			this.groupBox10.Controls.Add(this.runwayPrimaryPattern);
			this.groupBox10.Controls.Add(this.runwayPrimaryTakeoff);
			this.groupBox10.Controls.Add(this.runwayPrimaryLanding);
			this.groupBox10.Controls.Add(this.label55);
			this.groupBox10.Controls.Add(this.label56);
			this.groupBox10.Controls.Add(this.label57);
			resources.ApplyResources(this.groupBox10, "groupBox10");
			this.groupBox10.Name = "groupBox10";
			this.groupBox10.TabStop = false;
			this.runwayPrimaryPattern.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.runwayPrimaryPattern.FormattingEnabled = true;
			resources.ApplyResources(this.runwayPrimaryPattern, "runwayPrimaryPattern");
			this.runwayPrimaryPattern.Name = "runwayPrimaryPattern";
			this.runwayPrimaryTakeoff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.runwayPrimaryTakeoff.FormattingEnabled = true;
			resources.ApplyResources(this.runwayPrimaryTakeoff, "runwayPrimaryTakeoff");
			this.runwayPrimaryTakeoff.Name = "runwayPrimaryTakeoff";
			this.runwayPrimaryLanding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.runwayPrimaryLanding.FormattingEnabled = true;
			resources.ApplyResources(this.runwayPrimaryLanding, "runwayPrimaryLanding");
			this.runwayPrimaryLanding.Name = "runwayPrimaryLanding";
			resources.ApplyResources(this.label55, "label55");
			this.label55.Name = "label55";
			resources.ApplyResources(this.label56, "label56");
			this.label56.Name = "label56";
			resources.ApplyResources(this.label57, "label57");
			this.label57.Name = "label57";
			resources.ApplyResources(this.label61, "label61");
			this.label61.Name = "label61";
			this.runwayPatternAltituce.DecimalPlaces = 1;
			this.runwayPatternAltituce.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwayPatternAltituce, "runwayPatternAltituce");
			this.runwayPatternAltituce.Maximum = new decimal(new int[] {
            2500,
            0,
            0,
            0});
			this.runwayPatternAltituce.Name = "runwayPatternAltituce";
			this.runwayPrimaryProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.runwayPrimaryProperties.Controls.Add(this.runwayPrimaryLandingClosed);
			this.runwayPrimaryProperties.Controls.Add(this.gotRunwayPrimaryLeftVasi);
			this.runwayPrimaryProperties.Controls.Add(this.runwayPrimaryTakeoffClosed);
			this.runwayPrimaryProperties.Controls.Add(this.gotRunwayPrimaryRightVasi);
			this.runwayPrimaryProperties.Controls.Add(this.gotRunwayPrimaryOffsetThreshold);
			this.runwayPrimaryProperties.Controls.Add(this.gotRunwayPrimaryExtension);
			this.runwayPrimaryProperties.Controls.Add(this.groupRunwayPrimaryRightVasi);
			this.runwayPrimaryProperties.Controls.Add(this.groupRunwayPrimaryOffsetThreshold);
			this.runwayPrimaryProperties.Controls.Add(this.groupRunwayPrimaryLeftVasi);
			this.runwayPrimaryProperties.Controls.Add(this.groupRunwayPrimaryExtension);
			resources.ApplyResources(this.runwayPrimaryProperties, "runwayPrimaryProperties");
			this.runwayPrimaryProperties.Name = "runwayPrimaryProperties";
			this.runwayPrimaryProperties.Selected = false;
			resources.ApplyResources(this.runwayPrimaryLandingClosed, "runwayPrimaryLandingClosed");
			this.runwayPrimaryLandingClosed.Name = "runwayPrimaryLandingClosed";
			this.runwayPrimaryLandingClosed.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.gotRunwayPrimaryLeftVasi, "gotRunwayPrimaryLeftVasi");
			this.gotRunwayPrimaryLeftVasi.Name = "gotRunwayPrimaryLeftVasi";
			this.gotRunwayPrimaryLeftVasi.UseVisualStyleBackColor = true;
			this.gotRunwayPrimaryLeftVasi.CheckedChanged += new System.EventHandler(this.gotRunwayPrimaryLeftVasi_CheckedChanged);
			resources.ApplyResources(this.runwayPrimaryTakeoffClosed, "runwayPrimaryTakeoffClosed");
			this.runwayPrimaryTakeoffClosed.Name = "runwayPrimaryTakeoffClosed";
			this.runwayPrimaryTakeoffClosed.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.gotRunwayPrimaryRightVasi, "gotRunwayPrimaryRightVasi");
			this.gotRunwayPrimaryRightVasi.Name = "gotRunwayPrimaryRightVasi";
			this.gotRunwayPrimaryRightVasi.UseVisualStyleBackColor = true;
			this.gotRunwayPrimaryRightVasi.CheckedChanged += new System.EventHandler(this.gotRunwayPrimaryRightVasi_CheckedChanged);
			resources.ApplyResources(this.gotRunwayPrimaryOffsetThreshold, "gotRunwayPrimaryOffsetThreshold");
			this.gotRunwayPrimaryOffsetThreshold.Name = "gotRunwayPrimaryOffsetThreshold";
			this.gotRunwayPrimaryOffsetThreshold.UseVisualStyleBackColor = true;
			this.gotRunwayPrimaryOffsetThreshold.CheckedChanged += new System.EventHandler(this.gotRunwayPrimaryOffsetThreshold_CheckedChanged);
			resources.ApplyResources(this.gotRunwayPrimaryExtension, "gotRunwayPrimaryExtension");
			this.gotRunwayPrimaryExtension.Name = "gotRunwayPrimaryExtension";
			this.gotRunwayPrimaryExtension.UseVisualStyleBackColor = true;
			this.gotRunwayPrimaryExtension.CheckedChanged += new System.EventHandler(this.gotRunwayPrimaryOverrun_CheckedChanged);
			this.groupRunwayPrimaryRightVasi.Controls.Add(this.label85);
			this.groupRunwayPrimaryRightVasi.Controls.Add(this.label86);
			this.groupRunwayPrimaryRightVasi.Controls.Add(this.label87);
			this.groupRunwayPrimaryRightVasi.Controls.Add(this.label88);
			this.groupRunwayPrimaryRightVasi.Controls.Add(this.label89);
			this.groupRunwayPrimaryRightVasi.Controls.Add(this.runwayPrimaryRightVasiPitch);
			this.groupRunwayPrimaryRightVasi.Controls.Add(this.runwayPrimaryRightVasiSpacing);
			this.groupRunwayPrimaryRightVasi.Controls.Add(this.runwayPrimaryRightVasiBiasZ);
			this.groupRunwayPrimaryRightVasi.Controls.Add(this.runwayPrimaryRightVasiBiasX);
			this.groupRunwayPrimaryRightVasi.Controls.Add(this.runwayPrimaryRightVasiType);
			resources.ApplyResources(this.groupRunwayPrimaryRightVasi, "groupRunwayPrimaryRightVasi");
			this.groupRunwayPrimaryRightVasi.Name = "groupRunwayPrimaryRightVasi";
			this.groupRunwayPrimaryRightVasi.TabStop = false;
			resources.ApplyResources(this.label85, "label85");
			this.label85.Name = "label85";
			resources.ApplyResources(this.label86, "label86");
			this.label86.Name = "label86";
			resources.ApplyResources(this.label87, "label87");
			this.label87.Name = "label87";
			resources.ApplyResources(this.label88, "label88");
			this.label88.Name = "label88";
			resources.ApplyResources(this.label89, "label89");
			this.label89.Name = "label89";
			this.runwayPrimaryRightVasiPitch.DecimalPlaces = 2;
			this.runwayPrimaryRightVasiPitch.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
			resources.ApplyResources(this.runwayPrimaryRightVasiPitch, "runwayPrimaryRightVasiPitch");
			this.runwayPrimaryRightVasiPitch.Maximum = new decimal(new int[] {
            10,
            0,
            0,
            0});
			this.runwayPrimaryRightVasiPitch.Name = "runwayPrimaryRightVasiPitch";
			this.runwayPrimaryRightVasiPitch.Value = new decimal(new int[] {
            3,
            0,
            0,
            0});
			this.runwayPrimaryRightVasiSpacing.DecimalPlaces = 1;
			this.runwayPrimaryRightVasiSpacing.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwayPrimaryRightVasiSpacing, "runwayPrimaryRightVasiSpacing");
			this.runwayPrimaryRightVasiSpacing.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
			this.runwayPrimaryRightVasiSpacing.Name = "runwayPrimaryRightVasiSpacing";
			this.runwayPrimaryRightVasiBiasZ.DecimalPlaces = 1;
			this.runwayPrimaryRightVasiBiasZ.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwayPrimaryRightVasiBiasZ, "runwayPrimaryRightVasiBiasZ");
			this.runwayPrimaryRightVasiBiasZ.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
			this.runwayPrimaryRightVasiBiasZ.Minimum = new decimal(new int[] {
            100000,
            0,
            0,
            -2147483648});
			this.runwayPrimaryRightVasiBiasZ.Name = "runwayPrimaryRightVasiBiasZ";
			this.runwayPrimaryRightVasiBiasZ.ValueChanged += new System.EventHandler(this.onRunwayVasiBiasValueChanged);
			this.runwayPrimaryRightVasiBiasX.DecimalPlaces = 1;
			this.runwayPrimaryRightVasiBiasX.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwayPrimaryRightVasiBiasX, "runwayPrimaryRightVasiBiasX");
			this.runwayPrimaryRightVasiBiasX.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
			this.runwayPrimaryRightVasiBiasX.Minimum = new decimal(new int[] {
            100000,
            0,
            0,
            -2147483648});
			this.runwayPrimaryRightVasiBiasX.Name = "runwayPrimaryRightVasiBiasX";
			this.runwayPrimaryRightVasiBiasX.ValueChanged += new System.EventHandler(this.onRunwayVasiBiasValueChanged);
			this.runwayPrimaryRightVasiType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.runwayPrimaryRightVasiType.FormattingEnabled = true;
			resources.ApplyResources(this.runwayPrimaryRightVasiType, "runwayPrimaryRightVasiType");
			this.runwayPrimaryRightVasiType.Name = "runwayPrimaryRightVasiType";
			this.groupRunwayPrimaryOffsetThreshold.Controls.Add(this.label75);
			this.groupRunwayPrimaryOffsetThreshold.Controls.Add(this.runwayPrimaryOffsetThresholdLengthUnits);
			this.groupRunwayPrimaryOffsetThreshold.Controls.Add(this.runwayPrimaryOffsetThresholdLength);
			resources.ApplyResources(this.groupRunwayPrimaryOffsetThreshold, "groupRunwayPrimaryOffsetThreshold");
			this.groupRunwayPrimaryOffsetThreshold.Name = "groupRunwayPrimaryOffsetThreshold";
			this.groupRunwayPrimaryOffsetThreshold.TabStop = false;
			resources.ApplyResources(this.label75, "label75");
			this.label75.Name = "label75";
			resources.ApplyResources(this.runwayPrimaryOffsetThresholdLengthUnits, "runwayPrimaryOffsetThresholdLengthUnits");
			this.runwayPrimaryOffsetThresholdLengthUnits.Name = "runwayPrimaryOffsetThresholdLengthUnits";
			this.runwayPrimaryOffsetThresholdLength.DecimalPlaces = 1;
			this.runwayPrimaryOffsetThresholdLength.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwayPrimaryOffsetThresholdLength, "runwayPrimaryOffsetThresholdLength");
			this.runwayPrimaryOffsetThresholdLength.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
			this.runwayPrimaryOffsetThresholdLength.Name = "runwayPrimaryOffsetThresholdLength";
			this.groupRunwayPrimaryLeftVasi.Controls.Add(this.label84);
			this.groupRunwayPrimaryLeftVasi.Controls.Add(this.label83);
			this.groupRunwayPrimaryLeftVasi.Controls.Add(this.label82);
			this.groupRunwayPrimaryLeftVasi.Controls.Add(this.label81);
			this.groupRunwayPrimaryLeftVasi.Controls.Add(this.label80);
			this.groupRunwayPrimaryLeftVasi.Controls.Add(this.runwayPrimaryLeftVasiPitch);
			this.groupRunwayPrimaryLeftVasi.Controls.Add(this.runwayPrimaryLeftVasiSpacing);
			this.groupRunwayPrimaryLeftVasi.Controls.Add(this.runwayPrimaryLeftVasiBiasZ);
			this.groupRunwayPrimaryLeftVasi.Controls.Add(this.runwayPrimaryLeftVasiBiasX);
			this.groupRunwayPrimaryLeftVasi.Controls.Add(this.runwayPrimaryLeftVasiType);
			resources.ApplyResources(this.groupRunwayPrimaryLeftVasi, "groupRunwayPrimaryLeftVasi");
			this.groupRunwayPrimaryLeftVasi.Name = "groupRunwayPrimaryLeftVasi";
			this.groupRunwayPrimaryLeftVasi.TabStop = false;
			resources.ApplyResources(this.label84, "label84");
			this.label84.Name = "label84";
			resources.ApplyResources(this.label83, "label83");
			this.label83.Name = "label83";
			resources.ApplyResources(this.label82, "label82");
			this.label82.Name = "label82";
			resources.ApplyResources(this.label81, "label81");
			this.label81.Name = "label81";
			resources.ApplyResources(this.label80, "label80");
			this.label80.Name = "label80";
			this.runwayPrimaryLeftVasiPitch.DecimalPlaces = 2;
			this.runwayPrimaryLeftVasiPitch.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
			resources.ApplyResources(this.runwayPrimaryLeftVasiPitch, "runwayPrimaryLeftVasiPitch");
			this.runwayPrimaryLeftVasiPitch.Maximum = new decimal(new int[] {
            10,
            0,
            0,
            0});
			this.runwayPrimaryLeftVasiPitch.Name = "runwayPrimaryLeftVasiPitch";
			this.runwayPrimaryLeftVasiPitch.Value = new decimal(new int[] {
            3,
            0,
            0,
            0});
			this.runwayPrimaryLeftVasiSpacing.DecimalPlaces = 1;
			this.runwayPrimaryLeftVasiSpacing.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwayPrimaryLeftVasiSpacing, "runwayPrimaryLeftVasiSpacing");
			this.runwayPrimaryLeftVasiSpacing.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
			this.runwayPrimaryLeftVasiSpacing.Name = "runwayPrimaryLeftVasiSpacing";
			this.runwayPrimaryLeftVasiBiasZ.DecimalPlaces = 1;
			this.runwayPrimaryLeftVasiBiasZ.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwayPrimaryLeftVasiBiasZ, "runwayPrimaryLeftVasiBiasZ");
			this.runwayPrimaryLeftVasiBiasZ.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
			this.runwayPrimaryLeftVasiBiasZ.Minimum = new decimal(new int[] {
            100000,
            0,
            0,
            -2147483648});
			this.runwayPrimaryLeftVasiBiasZ.Name = "runwayPrimaryLeftVasiBiasZ";
			this.runwayPrimaryLeftVasiBiasZ.ValueChanged += new System.EventHandler(this.onRunwayVasiBiasValueChanged);
			this.runwayPrimaryLeftVasiBiasX.DecimalPlaces = 1;
			this.runwayPrimaryLeftVasiBiasX.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwayPrimaryLeftVasiBiasX, "runwayPrimaryLeftVasiBiasX");
			this.runwayPrimaryLeftVasiBiasX.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
			this.runwayPrimaryLeftVasiBiasX.Minimum = new decimal(new int[] {
            100000,
            0,
            0,
            -2147483648});
			this.runwayPrimaryLeftVasiBiasX.Name = "runwayPrimaryLeftVasiBiasX";
			this.runwayPrimaryLeftVasiBiasX.ValueChanged += new System.EventHandler(this.onRunwayVasiBiasValueChanged);
			this.runwayPrimaryLeftVasiType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.runwayPrimaryLeftVasiType.FormattingEnabled = true;
			resources.ApplyResources(this.runwayPrimaryLeftVasiType, "runwayPrimaryLeftVasiType");
			this.runwayPrimaryLeftVasiType.Name = "runwayPrimaryLeftVasiType";
			this.groupRunwayPrimaryExtension.Controls.Add(this.runwayPrimaryOverrunSelected);
			this.groupRunwayPrimaryExtension.Controls.Add(this.label74);
			this.groupRunwayPrimaryExtension.Controls.Add(this.runwayPrimaryBlastpadSelected);
			this.groupRunwayPrimaryExtension.Controls.Add(this.runwayPrimaryOverrunLengthUnits);
			this.groupRunwayPrimaryExtension.Controls.Add(this.runwayPrimaryOverrunLength);
			resources.ApplyResources(this.groupRunwayPrimaryExtension, "groupRunwayPrimaryExtension");
			this.groupRunwayPrimaryExtension.Name = "groupRunwayPrimaryExtension";
			this.groupRunwayPrimaryExtension.TabStop = false;
			resources.ApplyResources(this.runwayPrimaryOverrunSelected, "runwayPrimaryOverrunSelected");
			this.runwayPrimaryOverrunSelected.Name = "runwayPrimaryOverrunSelected";
			this.runwayPrimaryOverrunSelected.TabStop = true;
			this.runwayPrimaryOverrunSelected.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.label74, "label74");
			this.label74.Name = "label74";
			resources.ApplyResources(this.runwayPrimaryBlastpadSelected, "runwayPrimaryBlastpadSelected");
			this.runwayPrimaryBlastpadSelected.Name = "runwayPrimaryBlastpadSelected";
			this.runwayPrimaryBlastpadSelected.TabStop = true;
			this.runwayPrimaryBlastpadSelected.UseVisualStyleBackColor = true;
			resources.ApplyResources(this.runwayPrimaryOverrunLengthUnits, "runwayPrimaryOverrunLengthUnits");
			this.runwayPrimaryOverrunLengthUnits.Name = "runwayPrimaryOverrunLengthUnits";
			this.runwayPrimaryOverrunLength.DecimalPlaces = 1;
			this.runwayPrimaryOverrunLength.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			resources.ApplyResources(this.runwayPrimaryOverrunLength, "runwayPrimaryOverrunLength");
			this.runwayPrimaryOverrunLength.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
			this.runwayPrimaryOverrunLength.Name = "runwayPrimaryOverrunLength";
			this.imageProperties.Controls.Add(this.imageAspectRatioLabel);
			this.imageProperties.Controls.Add(this.label193);
		}
	}
}
