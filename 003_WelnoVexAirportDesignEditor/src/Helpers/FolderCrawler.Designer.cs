namespace WelnoVex.AirportDesignEditor.Helpers
{
    partial class FolderCrawler
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FolderCrawler));
            this.kryptonManager = new ComponentFactory.Krypton.Toolkit.KryptonManager(this.components);
            this.kryptonPanel = new ComponentFactory.Krypton.Toolkit.KryptonPanel();
            this.getStartFolderButton = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.startFolderTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.cancelButton = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.startButton = new ComponentFactory.Krypton.Toolkit.KryptonButton();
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
            this.kryptonPanel.Controls.Add(this.getStartFolderButton);
            this.kryptonPanel.Controls.Add(this.startFolderTextBox);
            this.kryptonPanel.Controls.Add(this.cancelButton);
            this.kryptonPanel.Controls.Add(this.startButton);
            resources.ApplyResources(this.kryptonPanel, "kryptonPanel");
            this.kryptonPanel.Name = "kryptonPanel";
            // 
            // getStartFolderButton
            // 
            this.HelpProviderHG.SetHelpKeyword(this.getStartFolderButton, resources.GetString("getStartFolderButton.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this.getStartFolderButton, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("getStartFolderButton.HelpNavigator"))));
            resources.ApplyResources(this.getStartFolderButton, "getStartFolderButton");
            this.getStartFolderButton.Name = "getStartFolderButton";
            this.HelpProviderHG.SetShowHelp(this.getStartFolderButton, ((bool)(resources.GetObject("getStartFolderButton.ShowHelp"))));
            this.getStartFolderButton.Values.Text = resources.GetString("getStartFolderButton.Values.Text");
            this.getStartFolderButton.Click += new System.EventHandler(this.onGetStartFolderButtonClick);
            // 
            // startFolderTextBox
            // 
            resources.ApplyResources(this.startFolderTextBox, "startFolderTextBox");
            this.startFolderTextBox.Name = "startFolderTextBox";
            this.startFolderTextBox.ReadOnly = true;
            // 
            // cancelButton
            // 
            this.HelpProviderHG.SetHelpKeyword(this.cancelButton, resources.GetString("cancelButton.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this.cancelButton, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("cancelButton.HelpNavigator"))));
            resources.ApplyResources(this.cancelButton, "cancelButton");
            this.cancelButton.Name = "cancelButton";
            this.HelpProviderHG.SetShowHelp(this.cancelButton, ((bool)(resources.GetObject("cancelButton.ShowHelp"))));
            this.cancelButton.Values.Text = resources.GetString("cancelButton.Values.Text");
            this.cancelButton.Click += new System.EventHandler(this.onCancelButtonClick);
            // 
            // startButton
            // 
            this.HelpProviderHG.SetHelpKeyword(this.startButton, resources.GetString("startButton.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this.startButton, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("startButton.HelpNavigator"))));
            resources.ApplyResources(this.startButton, "startButton");
            this.startButton.Name = "startButton";
            this.HelpProviderHG.SetShowHelp(this.startButton, ((bool)(resources.GetObject("startButton.ShowHelp"))));
            this.startButton.Values.Text = resources.GetString("startButton.Values.Text");
            this.startButton.Click += new System.EventHandler(this.onStartButtonClick);
            // 
            // HelpProviderHG
            // 
            resources.ApplyResources(this.HelpProviderHG, "HelpProviderHG");
            // 
            // FolderCrawler
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.kryptonPanel);
            this.HelpProviderHG.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "FolderCrawler";
            this.HelpProviderHG.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).EndInit();
            this.kryptonPanel.ResumeLayout(false);
            this.kryptonPanel.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private ComponentFactory.Krypton.Toolkit.KryptonManager kryptonManager;
        private ComponentFactory.Krypton.Toolkit.KryptonPanel kryptonPanel;
        private ComponentFactory.Krypton.Toolkit.KryptonTextBox startFolderTextBox;
        private ComponentFactory.Krypton.Toolkit.KryptonButton cancelButton;
        private ComponentFactory.Krypton.Toolkit.KryptonButton startButton;
        private ComponentFactory.Krypton.Toolkit.KryptonButton getStartFolderButton;
        private System.Windows.Forms.HelpProvider HelpProviderHG;
    }
}
