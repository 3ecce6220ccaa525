/*
 * A modal dialog that shows the current project name and airport ident and lets the user edit the
 * compile file name, the sync-with-project option and the output folder. Compile writes the edited
 * names back to shared settings, then raises StatusChanged while the progress bar listens to
 * compiler progress. It saves the settings file only if something was edited. The settingsChanged
 * flag collects edits from this form, the folder picker and the advanced options dialog, while
 * loading keeps the initial fill from counting as an edit in the sync handler.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Dialogs;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;

namespace WelnoVex.AirportDesignEditor.Helpers
{
	public class ProjectPropertiesCompileOptions : Form
	{
		/// <summary>
		/// Passed to StatusChanged on Compile and decides whether the settings file is written.
		/// </summary>
		private bool settingsChanged;
		private bool loading;

		private Button cancel;
		private Button compileButton;
		private TextBox projectName;
		private Label projectNameLabel;
		private GroupBox groupBox;
		private Label airportIdentLabel;
		private TextBox airportIdent;
		private TextBox compileFileName;
		private Label compileFileNameLabel;
		private CheckBox syncCompileWithProject;
		private Button advancedOptionsButton;
		private Label lbl1;
		private TextBox customCompileFolder;
		private Label label1;
		private Button openFolderButton;
		private ProgressBar progressBar1;

		private IContainer components = null;

		/// <summary>
		/// Raised with (false, false) on Cancel and with (true, settingsChanged) on Compile.
		/// </summary>
		public event ResultStatusDelegate StatusChanged;

		public ProjectPropertiesCompileOptions()
		{
			InitializeComponent();
			ActiveControl = compileButton;

			progressBar1.Visible = false;

			LoadProjectOptions();
		}

		#region METHODS
		private void LoadProjectOptions()
		{
			loading = true;

			// set the values based on the last saved settings
			projectName.Text = G.CurrentProjectSettings.ProjectName;
			// ProjectName comes from the project settings, but the ident is read from the current
			// airport.
			airportIdent.Text = FSEnvironment.CurrentAirport.ICAO;
			compileFileName.Text = G.CurrentProjectSettings.CompileFileName;
			// projectName is already filled, so when this fires the sync handler it copies the
			// loaded name into compileFileName.
			syncCompileWithProject.Checked = G.CurrentProjectSettings.SyncCompileNameWithProjectName;
			customCompileFolder.Text = G.CurrentProjectSettings.CompileFolder;

			// Must follow the assignments above, because the text-changed handler ignores loading
			// and sets the flag while the form is being filled.
			settingsChanged = false;

			loading = false;
		}

		private void SaveProjectOptions()
		{
			// save the project data
			FSEnvironment.SceneryFile.ProjectName = U.ValidateProjectName(projectName.Text);

			G.CurrentProjectSettings.CompileFileName = U.ValidateProjectName(compileFileName.Text);
			G.CurrentProjectSettings.SyncCompileNameWithProjectName = syncCompileWithProject.Checked;
		}
		#endregion
		
		#region EVENT HANDLERS
		private void OnCancelClick(object sender, EventArgs e)
		{
			if(StatusChanged != null)
				StatusChanged(false, false);

			Close();
		}

		private void OnCompileClick(object sender, EventArgs e)
		{
			// save all of the settings before proceeding
			SaveProjectOptions(); 

			// wire up the compiler's event so we can monitor the progress
			CompilerServices.ProgressChanged += CompilerProgressChanged;

			progressBar1.Visible = true;
			if(StatusChanged != null)
				StatusChanged(true, settingsChanged);
			// Unsubscribing once StatusChanged returns stops later progress events from reaching
			// this closing form.
			CompilerServices.ProgressChanged -= CompilerProgressChanged;

			progressBar1.Visible = false;

			if(settingsChanged)
				G.CurrentProjectSettings.Save(G.ProjectSettingsFilePath);

			Close();
		}

		private void CompilerProgressChanged(int count)
		{
			// count goes straight into Value, so it must stay within the bar's Minimum to Maximum
			// range or the ProgressBar throws.
			progressBar1.Value = count;
		}

		private void OnHelpButtonClick(object sender, EventArgs e)
		{
			
		}

		private void OnSyncCompileWithProjectCheckedChanged(object sender, EventArgs e)
		{
			if(!loading)
				settingsChanged = true;

			// Written to settings immediately, so it persists in memory even if the dialog is
			// cancelled.
			G.CurrentProjectSettings.SyncCompileNameWithProjectName = syncCompileWithProject.Checked;

			if(syncCompileWithProject.Checked)
			{
				compileFileName.Text = projectName.Text;
				compileFileName.Enabled = false;
			}
			else
				compileFileName.Enabled = true;
		}

		private void OnCompileFileNameTextChanged(object sender, EventArgs e)
		{
			settingsChanged = true;
		}

		private void OnCustomCompileFolderMouseHover(object sender, EventArgs e)
		{
			// Shows the full path for two seconds, since it can be longer than the box is wide.
			ToolTip tooltip = new ToolTip();

			tooltip.Show(customCompileFolder.Text, customCompileFolder, 100, 20, 2000);
		}

		private void OnAdvancedOptionsClick(object sender, EventArgs e)
		{
			// Disabled so a second advanced dialog cannot open while this one is showing.
			advancedOptionsButton.Enabled = false;

			using(ProjectPropertiesAdvancedCompileOptions dialog = new ProjectPropertiesAdvancedCompileOptions())
			{
				DialogHelper.ShowDialog(this, dialog, 100, 20);

				if(dialog.SettingsChanged)
				{
					settingsChanged = true;

					// The advanced dialog writes the folder to settings, so the box is refreshed
					// from there.
					customCompileFolder.Text = G.CurrentProjectSettings.CompileFolder;
				}
			}

			ActiveControl = compileButton;
			advancedOptionsButton.Enabled = true;
		}

		private void OnFindFileButtonClick(object sender, EventArgs e)
		{
			string currentFolder = customCompileFolder.Text;
			string fileName = compileFileName.Text;
			GetPathArgs args = DialogHelper.SaveFile("Select Compile File Name", currentFolder, fileName, DialogHelper.BglFilter);
		
			if(args.Result != DialogResult.OK)
				return;

			// get the current file info
            System.IO.FileInfo path = new System.IO.FileInfo(args.SelectedPath);

		    // Unchecking runs the sync handler first, which re-enables the name box before the
		    // picked name is written, for example out.bgl in D:\Build gives "out" and folder
		    // D:\Build.
		    syncCompileWithProject.Checked = false;
			compileFileName.Text = System.IO.Path.GetFileNameWithoutExtension(path.Name);
			G.CurrentProjectSettings.CompileLocation = CompileLocation.ToCustomFolder;
			G.CurrentProjectSettings.CustomCompileFolder = path.DirectoryName;
			customCompileFolder.Text = path.DirectoryName;
		}

		protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
		{
			// Enter starts Compile from whichever control has focus.
			if(keyData == Keys.Return)
			{
				compileButton.PerformClick();
				return true;
			}
			return base.ProcessCmdKey(ref msg, keyData);			
		}

		protected override void Dispose(bool disposing)
		{
			if(disposing && (components != null))
				components.Dispose();
		
			base.Dispose(disposing); 
		}
		#endregion

		#region DESIGNER
		private void InitializeComponent()
		{
			this.cancel = new Button();
			this.compileButton = new Button();
			this.projectName = new TextBox();
			this.projectNameLabel = new Label();
			this.groupBox = new GroupBox();
			this.syncCompileWithProject = new CheckBox();
			this.compileFileName = new TextBox();
			this.compileFileNameLabel = new Label();
			this.airportIdentLabel = new Label();
			this.airportIdent = new TextBox();
			this.advancedOptionsButton = new Button();
			this.lbl1 = new Label();
			this.customCompileFolder = new TextBox();
			this.label1 = new Label();
			this.openFolderButton = new Button();
			this.progressBar1 = new ProgressBar();
			this.groupBox.SuspendLayout();
			this.SuspendLayout();

			// cancel
			this.cancel.DialogResult = DialogResult.Cancel;
			this.cancel.Location = new Point(329, 311);
			this.cancel.Margin = new Padding(3, 2, 3, 2);
			this.cancel.Name = "cancel";
			this.cancel.Size = new Size(75, 31);
			this.cancel.TabIndex = 26;
			this.cancel.Text = "Cancel";
			this.cancel.UseVisualStyleBackColor = true;
			this.cancel.Click += new EventHandler(this.OnCancelClick);

			// compileButton
			this.compileButton.Location = new Point(15, 311);
			this.compileButton.Margin = new Padding(3, 2, 3, 2);
			this.compileButton.Name = "compileButton";
			this.compileButton.Size = new Size(75, 31);
			this.compileButton.TabIndex = 27;
			this.compileButton.Text = "Compile";
			this.compileButton.UseVisualStyleBackColor = true;
			this.compileButton.Click += new EventHandler(this.OnCompileClick);

			// projectName
			this.projectName.Location = new Point(15, 32);
			this.projectName.Margin = new Padding(3, 2, 3, 2);
			this.projectName.Name = "projectName";
			this.projectName.ReadOnly = true;
			this.projectName.Size = new Size(223, 22);
			this.projectName.TabIndex = 32;
			this.projectName.TextAlign = HorizontalAlignment.Center;

			// projectNameLabel
			this.projectNameLabel.Location = new Point(12, 9);
			this.projectNameLabel.Name = "projectNameLabel";
			this.projectNameLabel.Size = new Size(157, 20);
			this.projectNameLabel.TabIndex = 33;
			this.projectNameLabel.Text = "Project Name";

			// groupBox
			this.groupBox.Controls.Add(this.syncCompileWithProject);
			this.groupBox.Controls.Add(this.compileFileName);
			this.groupBox.Controls.Add(this.compileFileNameLabel);
			this.groupBox.Location = new Point(15, 68);
			this.groupBox.Margin = new Padding(3, 2, 3, 2);
			this.groupBox.Name = "groupBox";
			this.groupBox.Padding = new Padding(3, 2, 3, 2);
			this.groupBox.Size = new Size(387, 126);
			this.groupBox.TabIndex = 79;
			this.groupBox.TabStop = false;
			this.groupBox.Text = "Compile";

			// syncCompileWithProject
			this.syncCompileWithProject.AutoSize = true;
			this.syncCompileWithProject.CheckAlign = ContentAlignment.MiddleRight;
			this.syncCompileWithProject.Location = new Point(65, 84);
			this.syncCompileWithProject.Margin = new Padding(3, 2, 3, 2);
			this.syncCompileWithProject.Name = "syncCompileWithProject";
			this.syncCompileWithProject.Size = new Size(299, 21);
			this.syncCompileWithProject.TabIndex = 75;
			this.syncCompileWithProject.Text = "Sync Compile File Name with Project Name";
			this.syncCompileWithProject.UseVisualStyleBackColor = true;
			this.syncCompileWithProject.CheckedChanged += new EventHandler(this.OnSyncCompileWithProjectCheckedChanged);

			// compileFileName
			this.compileFileName.Location = new Point(19, 57);
			this.compileFileName.Margin = new Padding(3, 2, 3, 2);
			this.compileFileName.Name = "compileFileName";
			this.compileFileName.Size = new Size(345, 22);
			this.compileFileName.TabIndex = 6;
			this.compileFileName.TextAlign = HorizontalAlignment.Center;
			this.compileFileName.TextChanged += new EventHandler(this.OnCompileFileNameTextChanged);

			// compileFileNameLabel
			this.compileFileNameLabel.Location = new Point(16, 30);
			this.compileFileNameLabel.Name = "compileFileNameLabel";
			this.compileFileNameLabel.Size = new Size(132, 23);
			this.compileFileNameLabel.TabIndex = 5;
			this.compileFileNameLabel.Text = "Compile File Name";

			// airportIdentLabel
			this.airportIdentLabel.Location = new Point(299, 6);
			this.airportIdentLabel.Name = "airportIdentLabel";
			this.airportIdentLabel.Size = new Size(96, 23);
			this.airportIdentLabel.TabIndex = 81;
			this.airportIdentLabel.Text = "Airport Ident";
			this.airportIdentLabel.TextAlign = ContentAlignment.MiddleLeft;

			// airportIdent
			this.airportIdent.Location = new Point(301, 32);
			this.airportIdent.Margin = new Padding(3, 2, 3, 2);
			this.airportIdent.Name = "airportIdent";
			this.airportIdent.ReadOnly = true;
			this.airportIdent.Size = new Size(100, 22);
			this.airportIdent.TabIndex = 82;
			this.airportIdent.TextAlign = HorizontalAlignment.Center;

			// advancedOptionsButton
			this.advancedOptionsButton.Location = new Point(352, 257);
			this.advancedOptionsButton.Margin = new Padding(3, 2, 3, 2);
			this.advancedOptionsButton.Name = "advancedOptionsButton";
			this.advancedOptionsButton.Size = new Size(51, 25);
			this.advancedOptionsButton.TabIndex = 83;
			this.advancedOptionsButton.Text = ">>>";
			this.advancedOptionsButton.UseVisualStyleBackColor = true;
			this.advancedOptionsButton.Click += new EventHandler(this.OnAdvancedOptionsClick);

			// lbl1
			this.lbl1.AutoSize = true;
			this.lbl1.Location = new Point(253, 262);
			this.lbl1.Name = "lbl1";
			this.lbl1.Size = new Size(93, 17);
			this.lbl1.TabIndex = 84;
			this.lbl1.Text = "More Options";

			// customCompileFolder
			this.customCompileFolder.BackColor = SystemColors.Info;
			this.customCompileFolder.Location = new Point(15, 223);
			this.customCompileFolder.Margin = new Padding(4);
			this.customCompileFolder.Name = "customCompileFolder";
			this.customCompileFolder.ReadOnly = true;
			this.customCompileFolder.Size = new Size(387, 22);
			this.customCompileFolder.TabIndex = 85;
			this.customCompileFolder.MouseHover += new EventHandler(this.OnCustomCompileFolderMouseHover);

			// label1
			this.label1.AutoSize = true;
			this.label1.Location = new Point(15, 203);
			this.label1.Name = "label1";
			this.label1.Size = new Size(102, 17);
			this.label1.TabIndex = 86;
			this.label1.Text = "Compile Folder";

			// openFolderButton
			this.openFolderButton.Location = new Point(15, 257);
			this.openFolderButton.Margin = new Padding(3, 2, 3, 2);
			this.openFolderButton.Name = "openFolderButton";
			this.openFolderButton.Size = new Size(101, 25);
			this.openFolderButton.TabIndex = 87;
			this.openFolderButton.Text = "Open Folder";
			this.openFolderButton.UseVisualStyleBackColor = true;
			this.openFolderButton.Click += new EventHandler(this.OnFindFileButtonClick);

			// progressBar1
			this.progressBar1.Location = new Point(109, 319);
			this.progressBar1.Name = "progressBar1";
			this.progressBar1.Size = new Size(200, 15);
			this.progressBar1.TabIndex = 88;

			// ProjectPropertiesCompileOptions
			this.AcceptButton = this.compileButton;
			this.AutoScaleDimensions = new SizeF(8F, 16F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.CancelButton = this.cancel;
			this.ClientSize = new Size(424, 361);
			this.Controls.Add(this.progressBar1);
			this.Controls.Add(this.openFolderButton);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.customCompileFolder);
			this.Controls.Add(this.lbl1);
			this.Controls.Add(this.advancedOptionsButton);
			this.Controls.Add(this.airportIdent);
			this.Controls.Add(this.airportIdentLabel);
			this.Controls.Add(this.groupBox);
			this.Controls.Add(this.projectNameLabel);
			this.Controls.Add(this.projectName);
			this.Controls.Add(this.compileButton);
			this.Controls.Add(this.cancel);
			this.FormBorderStyle = FormBorderStyle.FixedSingle;
			this.Margin = new Padding(3, 2, 3, 2);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ProjectPropertiesCompileOptions";
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Compile Options";
			this.groupBox.ResumeLayout(false);
			this.groupBox.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion
	}
}
