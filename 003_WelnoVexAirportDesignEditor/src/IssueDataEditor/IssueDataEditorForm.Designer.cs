namespace WelnoVex.AirportDesignEditor.IssueDataEditor
{
    partial class IssueDataEditorForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(IssueDataEditorForm));
            this.kryptonManager = new ComponentFactory.Krypton.Toolkit.KryptonManager(this.components);
            this.kryptonPanel = new ComponentFactory.Krypton.Toolkit.KryptonPanel();
            this.kryptonLabel1 = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.issueLevel = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
            this.doneButton = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.issueListView = new BrightIdeasSoftware.ObjectListView();
            this.descriptionColumn = new BrightIdeasSoftware.OLVColumn();
            this.severityColumn = new BrightIdeasSoftware.OLVColumn();
            this.HelpProviderHG = new System.Windows.Forms.HelpProvider();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).BeginInit();
            this.kryptonPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.issueLevel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.issueListView)).BeginInit();
            this.SuspendLayout();
            // 
            // kryptonManager
            // 
            this.kryptonManager.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2010Silver;
            // 
            // kryptonPanel
            // 
            this.kryptonPanel.Controls.Add(this.kryptonLabel1);
            this.kryptonPanel.Controls.Add(this.issueLevel);
            this.kryptonPanel.Controls.Add(this.doneButton);
            this.kryptonPanel.Controls.Add(this.issueListView);
            resources.ApplyResources(this.kryptonPanel, "kryptonPanel");
            this.kryptonPanel.Name = "kryptonPanel";
            // 
            // kryptonLabel1
            // 
            resources.ApplyResources(this.kryptonLabel1, "kryptonLabel1");
            this.kryptonLabel1.Name = "kryptonLabel1";
            this.kryptonLabel1.Values.Text = resources.GetString("kryptonLabel1.Values.Text");
            // 
            // issueLevel
            // 
            this.issueLevel.DropDownWidth = 128;
            this.issueLevel.InputControlStyle = ComponentFactory.Krypton.Toolkit.InputControlStyle.Ribbon;
            resources.ApplyResources(this.issueLevel, "issueLevel");
            this.issueLevel.Name = "issueLevel";
            this.issueLevel.SelectedIndexChanged += new System.EventHandler(this.onIssueLevelSelectedIndexChanged);
            // 
            // doneButton
            // 
            resources.ApplyResources(this.doneButton, "doneButton");
            this.HelpProviderHG.SetHelpKeyword(this.doneButton, resources.GetString("doneButton.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this.doneButton, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("doneButton.HelpNavigator"))));
            this.doneButton.Name = "doneButton";
            this.HelpProviderHG.SetShowHelp(this.doneButton, ((bool)(resources.GetObject("doneButton.ShowHelp"))));
            this.doneButton.Values.Text = resources.GetString("doneButton.Values.Text");
            this.doneButton.Click += new System.EventHandler(this.onCancelButtonClick);
            // 
            // issueListView
            // 
            this.issueListView.AllColumns.Add(this.descriptionColumn);
            this.issueListView.AllColumns.Add(this.severityColumn);
            resources.ApplyResources(this.issueListView, "issueListView");
            this.issueListView.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.SingleClick;
            this.issueListView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.descriptionColumn,
            this.severityColumn});
            this.issueListView.FullRowSelect = true;
            this.issueListView.GridLines = true;
            this.issueListView.HeaderWordWrap = true;
            this.HelpProviderHG.SetHelpKeyword(this.issueListView, resources.GetString("issueListView.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this.issueListView, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("issueListView.HelpNavigator"))));
            this.issueListView.MultiSelect = false;
            this.issueListView.Name = "issueListView";
            this.issueListView.RenderNonEditableCheckboxesAsDisabled = true;
            this.issueListView.SelectedColumnTint = System.Drawing.Color.FromArgb(15, 255, 255, 192);
            this.issueListView.ShowGroups = false;
            this.HelpProviderHG.SetShowHelp(this.issueListView, ((bool)(resources.GetObject("issueListView.ShowHelp"))));
            this.issueListView.ShowImagesOnSubItems = true;
            this.issueListView.SortGroupItemsByPrimaryColumn = false;
            this.issueListView.UseAlternatingBackColors = true;
            this.issueListView.UseCompatibleStateImageBehavior = false;
            this.issueListView.UseSubItemCheckBoxes = true;
            this.issueListView.View = System.Windows.Forms.View.Details;
            // 
            // descriptionColumn
            // 
            this.descriptionColumn.AspectName = "Description";
            this.descriptionColumn.FillsFreeSpace = true;
            this.descriptionColumn.IsEditable = false;
            resources.ApplyResources(this.descriptionColumn, "descriptionColumn");
            // 
            // severityColumn
            // 
            this.severityColumn.AspectName = "Severity";
            this.severityColumn.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            resources.ApplyResources(this.severityColumn, "severityColumn");
            // 
            // HelpProviderHG
            // 
            resources.ApplyResources(this.HelpProviderHG, "HelpProviderHG");
            // 
            // IssueDataEditorForm
            // 
            this.AcceptButton = this.doneButton;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.kryptonPanel);
            this.HelpProviderHG.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "IssueDataEditorForm";
            this.HelpProviderHG.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).EndInit();
            this.kryptonPanel.ResumeLayout(false);
            this.kryptonPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.issueLevel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.issueListView)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private ComponentFactory.Krypton.Toolkit.KryptonManager kryptonManager;
        private ComponentFactory.Krypton.Toolkit.KryptonPanel kryptonPanel;
        private ComponentFactory.Krypton.Toolkit.KryptonButton doneButton;
        private BrightIdeasSoftware.ObjectListView issueListView;
        private BrightIdeasSoftware.OLVColumn severityColumn;
        private BrightIdeasSoftware.OLVColumn descriptionColumn;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel kryptonLabel1;
        private ComponentFactory.Krypton.Toolkit.KryptonComboBox issueLevel;
        private System.Windows.Forms.HelpProvider HelpProviderHG;
    }
}
