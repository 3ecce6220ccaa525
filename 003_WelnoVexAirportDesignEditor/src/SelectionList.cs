/*
 * Shows the text form of the shared G.Selection in a read-only box and keeps it current. The
 * constructor builds the controls, subscribes to SelectionChanged and fills the box once. Each
 * change event then rewrites the whole text. Both the Close button and Dispose remove the
 * subscription, so a closed form stops getting updates.
 */
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor
    {
    /// <summary>
    /// Shows the current selection as text
    /// </summary>
    public class SelectionList : Form
        {
        private TextBox selectionData;
        private Button buttonClose;
        private System.Windows.Forms.HelpProvider HelpProviderHG;
        private System.ComponentModel.IContainer components = null;

        public SelectionList()
            {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            // This must come after InitializeComponent, because the handler writes to
            // selectionData, which is created there.
            G.Selection.SelectionChanged += onSelectionSelectionChanged;       // register for notifications of selection changes
            selectionData.Text = G.Selection.ToString();
            }

        /// <summary>
        /// Ignores its argument and reads G.Selection again.
        /// </summary>
        void onSelectionSelectionChanged(SYRITIASelection selection)
            {
            selectionData.Text = G.Selection.ToString();
            }

        private void onButtonCloseClick(object sender, System.EventArgs e)
            {
            // Removing a handler that is not attached does nothing, so the second removal in
            // Dispose is harmless.
            G.Selection.SelectionChanged -= onSelectionSelectionChanged;
            Close();
            }

        protected override void Dispose(bool disposing)
            {
            if (disposing)
                {
                G.Selection.SelectionChanged -= onSelectionSelectionChanged;
                }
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SelectionList));
            this.selectionData = new System.Windows.Forms.TextBox();
            this.buttonClose = new System.Windows.Forms.Button();
            this.HelpProviderHG = new System.Windows.Forms.HelpProvider();
            this.SuspendLayout();
            // 
            // selectionData
            // 
            this.selectionData.BackColor = System.Drawing.SystemColors.Info;
            this.HelpProviderHG.SetHelpKeyword(this.selectionData, resources.GetString("selectionData.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this.selectionData, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("selectionData.HelpNavigator"))));
            resources.ApplyResources(this.selectionData, "selectionData");
            this.selectionData.Name = "selectionData";
            this.selectionData.ReadOnly = true;
            this.HelpProviderHG.SetShowHelp(this.selectionData, ((bool)(resources.GetObject("selectionData.ShowHelp"))));
            // 
            // buttonClose
            // 
            this.HelpProviderHG.SetHelpKeyword(this.buttonClose, resources.GetString("buttonClose.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this.buttonClose, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("buttonClose.HelpNavigator"))));
            resources.ApplyResources(this.buttonClose, "buttonClose");
            this.buttonClose.Name = "buttonClose";
            this.HelpProviderHG.SetShowHelp(this.buttonClose, ((bool)(resources.GetObject("buttonClose.ShowHelp"))));
            this.buttonClose.UseVisualStyleBackColor = true;
            this.buttonClose.Click += new System.EventHandler(this.onButtonCloseClick);
            // 
            // HelpProviderHG
            // 
            resources.ApplyResources(this.HelpProviderHG, "HelpProviderHG");
            // 
            // SelectionList
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.buttonClose);
            this.Controls.Add(this.selectionData);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.HelpProviderHG.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SelectionList";
            this.HelpProviderHG.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this.ResumeLayout(false);
            this.PerformLayout();
            }
        #endregion
        }
    }
