namespace WelnoVex.AirportDesignEditor
{
	partial class SetApronDrawSteps
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SetApronDrawSteps));
			this.kryptonManager = new ComponentFactory.Krypton.Toolkit.KryptonManager(this.components);
			this.kryptonPanel = new ComponentFactory.Krypton.Toolkit.KryptonPanel();
			this.kryptonLabel1 = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
			this.apronStepCount = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
			this.ok = new ComponentFactory.Krypton.Toolkit.KryptonButton();
			this.HelpProviderHG = new System.Windows.Forms.HelpProvider();
			((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).BeginInit();
			this.kryptonPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// kryptonManager
			// 
			this.kryptonManager.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2010Silver;
			// 
			// kryptonPanel
			// 
			this.kryptonPanel.Controls.Add(this.kryptonLabel1);
			this.kryptonPanel.Controls.Add(this.apronStepCount);
			this.kryptonPanel.Controls.Add(this.ok);
			resources.ApplyResources(this.kryptonPanel, "kryptonPanel");
			this.kryptonPanel.Name = "kryptonPanel";
			// 
			// kryptonLabel1
			// 
			resources.ApplyResources(this.kryptonLabel1, "kryptonLabel1");
			this.kryptonLabel1.Name = "kryptonLabel1";
			this.kryptonLabel1.Values.Text = resources.GetString("kryptonLabel1.Values.Text");
			// 
			// apronStepCount
			// 
			resources.ApplyResources(this.apronStepCount, "apronStepCount");
			this.apronStepCount.Maximum = new decimal(new int[] {
			200,
			0,
			0,
			0});
			this.apronStepCount.Minimum = new decimal(new int[] {
			5,
			0,
			0,
			0});
			this.apronStepCount.Name = "apronStepCount";
			this.apronStepCount.Value = new decimal(new int[] {
			36,
			0,
			0,
			0});
			// 
			// ok
			// 
			this.HelpProviderHG.SetHelpKeyword(this.ok, resources.GetString("ok.HelpKeyword"));
			this.HelpProviderHG.SetHelpNavigator(this.ok, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("ok.HelpNavigator"))));
			resources.ApplyResources(this.ok, "ok");
			this.ok.Name = "ok";
			this.HelpProviderHG.SetShowHelp(this.ok, ((bool)(resources.GetObject("ok.ShowHelp"))));
			this.ok.Values.Text = resources.GetString("ok.Values.Text");
			this.ok.Click += new System.EventHandler(this.onOkClick);
			// 
			// HelpProviderHG
			// 
			resources.ApplyResources(this.HelpProviderHG, "HelpProviderHG");
			// 
			// SetApronDrawSteps
			// 
			this.AcceptButton = this.ok;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.kryptonPanel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.HelpProviderHG.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
			this.HelpProviderHG.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "SetApronDrawSteps";
			this.HelpProviderHG.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
			((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).EndInit();
			this.kryptonPanel.ResumeLayout(false);
			this.kryptonPanel.PerformLayout();
			this.ResumeLayout(false);
		}

		#endregion

		private ComponentFactory.Krypton.Toolkit.KryptonManager kryptonManager;
		private ComponentFactory.Krypton.Toolkit.KryptonPanel kryptonPanel;
		private ComponentFactory.Krypton.Toolkit.KryptonLabel kryptonLabel1;
		private ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown apronStepCount;
		private ComponentFactory.Krypton.Toolkit.KryptonButton ok;
		private System.Windows.Forms.HelpProvider HelpProviderHG;
	}
}
