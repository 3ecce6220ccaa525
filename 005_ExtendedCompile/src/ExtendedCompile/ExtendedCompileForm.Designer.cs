namespace ExtendedCompile
{
    partial class ExtendedCompileForm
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
            this.compile = new System.Windows.Forms.Button();
            this.cancel = new System.Windows.Forms.Button();
            this.description = new System.Windows.Forms.TextBox();
            this.progressBar1 = new System.Windows.Forms.ProgressBar();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.label1 = new System.Windows.Forms.Label();
            this.splitOption = new System.Windows.Forms.ComboBox();
            this.lbllabel2 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // compile
            // 
            this.compile.Location = new System.Drawing.Point(3, 141);
            this.compile.Name = "compile";
            this.compile.Size = new System.Drawing.Size(75, 23);
            this.compile.TabIndex = 6;
            this.compile.Text = "Compile";
            this.compile.UseVisualStyleBackColor = true;
            this.compile.Click += new System.EventHandler(this.compileClick);
            // 
            // cancel
            // 
            this.cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cancel.Location = new System.Drawing.Point(315, 141);
            this.cancel.Name = "cancel";
            this.cancel.Size = new System.Drawing.Size(75, 23);
            this.cancel.TabIndex = 8;
            this.cancel.Text = "Cancel";
            this.cancel.UseVisualStyleBackColor = true;
            this.cancel.Click += new System.EventHandler(this.cancelClick);
            // 
            // description
            // 
            this.description.Location = new System.Drawing.Point(12, 39);
            this.description.Multiline = true;
            this.description.Name = "description";
            this.description.ReadOnly = true;
            this.description.Size = new System.Drawing.Size(378, 58);
            this.description.TabIndex = 5;
            // 
            // progressBar1
            // 
            this.progressBar1.Location = new System.Drawing.Point(12, 113);
            this.progressBar1.Name = "progressBar1";
            this.progressBar1.Size = new System.Drawing.Size(378, 11);
            this.progressBar1.TabIndex = 4;
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1Tick);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label1.Font = new System.Drawing.Font("Arial", 9.75F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(140, 143);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(118, 18);
            this.label1.TabIndex = 7;
            this.label1.Text = "Airport Compiled";
            // 
            // splitOption
            // 
            this.splitOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.splitOption.FormattingEnabled = true;
            this.splitOption.Items.AddRange(new object[] {
            "No Split",
            "Simple Split",
            "\'AFCAD\' Split",
            "Complex Split"});
            this.splitOption.Location = new System.Drawing.Point(84, 12);
            this.splitOption.Name = "splitOption";
            this.splitOption.Size = new System.Drawing.Size(134, 21);
            this.splitOption.TabIndex = 9;
            this.splitOption.SelectedIndexChanged += new System.EventHandler(this.onSplitOptionSelectedIndexChanged);
            // 
            // lbllabel2
            // 
            this.lbllabel2.AutoSize = true;
            this.lbllabel2.Location = new System.Drawing.Point(12, 15);
            this.lbllabel2.Name = "lbllabel2";
            this.lbllabel2.Size = new System.Drawing.Size(66, 13);
            this.lbllabel2.TabIndex = 10;
            this.lbllabel2.Text = "Split Options";
            // 
            // ExtendedCompileForm
            // 
            this.AcceptButton = this.compile;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.cancel;
            this.ClientSize = new System.Drawing.Size(402, 175);
            this.Controls.Add(this.lbllabel2);
            this.Controls.Add(this.splitOption);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.progressBar1);
            this.Controls.Add(this.description);
            this.Controls.Add(this.cancel);
            this.Controls.Add(this.compile);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "ExtendedCompileForm";
            this.Text = "Extended Compile";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button compile;
        private System.Windows.Forms.Button cancel;
        private System.Windows.Forms.TextBox description;
        private System.Windows.Forms.ProgressBar progressBar1;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox splitOption;
        private System.Windows.Forms.Label lbllabel2;
    }
}
