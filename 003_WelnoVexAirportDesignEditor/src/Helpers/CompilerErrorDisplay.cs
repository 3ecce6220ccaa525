/*
 * Shows the text passed to the constructor in a read-only rich text box, with a Close button that
 * also answers Escape through CancelButton; layout and help settings come from the form's
 * resources.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    public class CompilerErrorDisplay : Form
    {
        private Button close;
        private RichTextBox richTextBox1;
        private HelpProvider HelpProviderHG;
        private IContainer components = null;

        public CompilerErrorDisplay(string displayCode)
        {
            InitializeComponent();
            richTextBox1.Text = displayCode;
            // Focus starts on Close rather than the text box, so Enter closes the dialog.
            ActiveControl = close;
        }

        private void close_Click(object sender, EventArgs e)
        {
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(CompilerErrorDisplay));
            this.close = new System.Windows.Forms.Button();
            this.richTextBox1 = new System.Windows.Forms.RichTextBox();
            this.HelpProviderHG = new System.Windows.Forms.HelpProvider();
            this.SuspendLayout();
            // 
            // close
            // 
            this.close.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.HelpProviderHG.SetHelpKeyword(this.close, resources.GetString("close.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this.close, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("close.HelpNavigator"))));
            resources.ApplyResources(this.close, "close");
            this.close.Name = "close";
            this.HelpProviderHG.SetShowHelp(this.close, ((bool)(resources.GetObject("close.ShowHelp"))));
            this.close.UseVisualStyleBackColor = true;
            this.close.Click += new System.EventHandler(this.close_Click);
            // 
            // richTextBox1
            // 
            this.richTextBox1.BackColor = System.Drawing.SystemColors.Info;
            this.HelpProviderHG.SetHelpKeyword(this.richTextBox1, resources.GetString("richTextBox1.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this.richTextBox1, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("richTextBox1.HelpNavigator"))));
            resources.ApplyResources(this.richTextBox1, "richTextBox1");
            this.richTextBox1.Name = "richTextBox1";
            this.richTextBox1.ReadOnly = true;
            this.HelpProviderHG.SetShowHelp(this.richTextBox1, ((bool)(resources.GetObject("richTextBox1.ShowHelp"))));
            // 
            // HelpProviderHG
            // 
            resources.ApplyResources(this.HelpProviderHG, "HelpProviderHG");
            // 
            // CompilerErrorDisplay
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.close;
            this.Controls.Add(this.richTextBox1);
            this.Controls.Add(this.close);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.HelpProviderHG.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CompilerErrorDisplay";
            this.HelpProviderHG.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this.ResumeLayout(false);
        }
    }
}
