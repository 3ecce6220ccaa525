/*
 * Imports settings and data from another Airport Design Editor installation into the running one
 * through a modal form. Choosing a source folder runs ProcessDialog, which checks that folder and
 * works out the version folders. The Setup* methods then set each checkbox's state and text from
 * what exists on disk and from earlier-import flags, and they fill pathDictionary with the simple
 * file and folder copies. The Import button runs each checked option in a fixed order, then
 * reloads the destination Settings.ini and closes the form with OK. Per-item copy failures are
 * shown in message boxes and do not stop the rest of the import.
 */
namespace WelnoVex.AirportDesignEditor.Helpers {
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Data;
	using System.Drawing;
	using System.IO;
	using System.Linq;
	using System.Windows.Forms;
	using AMS.Profile;
	using WelnoVex.Flightsim.Helpers;

	public class ImportSettingsAndData : Form {
		/// <summary>
		/// Used both as the folder-picker start location and as sourcePath until the user picks a
		/// folder.
		/// </summary>
		private string startFolder = @"c:\MSFS";
		private String sourceVersionFolder;
		private String destinationVersionFolder;

		private String sourceSettingsPath;
		private String destinationSettingsPath;

		/// <summary>
		/// Keyed by PathRecord.FriendlyName. OnImportButtonClick looks entries up by literal
		/// strings, so each key must match exactly or the lookup throws KeyNotFoundException.
		/// </summary>
		private Dictionary<String, PathRecord> pathDictionary;
		private String sourcePath;
		
		private String sourceProkeyPath;
		private String destinationProkeyPath;

		private String sourceThumbsFolder;
		private String destinationThumbsFolder;
		/// <summary>
		/// Chosen in SetupThumbnailOptions. When true, ProcessThumbnails only records the old
		/// folder's path and copies no thumbnails.
		/// </summary>
		private Boolean useExistingThumbsFolder;
		
		/// <summary>
		/// The options group and the Import button stay disabled until ProcessDialog accepts a
		/// source folder. Every path field except sourcePath is set there, so the import handlers
		/// rely on that gate.
		/// </summary>
		public ImportSettingsAndData() {
			this.InitializeComponent();
				this.importOptionsGroupBox.Enabled = false;
				this.importButton.Enabled = false;
				sourcePath = startFolder;
		}

		/// <summary>
		/// On Cancel, nothing changes, and a previously accepted source folder stays in effect.
		/// </summary>
		private void OnGetSourceFolderClick(object sender, EventArgs e){
			GetPathArgs args = DialogHelper.GetFolder("Select Source Folder", startFolder);
			
			if (args.Result == DialogResult.OK) {
				sourcePath = args.SelectedPath;
				this.ProcessDialog();
			}
		}

		/// <summary>
		/// A folder counts as a valid source only if "Airport Design Editor.exe" sits directly in
		/// it. For example, with sourcePath D:\Old, sourceVersionFolder becomes D:\Old\ followed by
		/// FSEnvironment.TargetVersion, while the destination side comes from
		/// FSEnvironment.VersionFolder.
		/// </summary>
		private void ProcessDialog() {
			if (!File.Exists(Path.Combine(sourcePath, "Airport Design Editor.exe"))) {
				MessageBox.Show("The path you set does not contain a copy of Airport Design Editor.  This path must point to the main folder that contains Airport Design Editor.exe.  Please try again.", "SYRITIA Source Folder", MessageBoxButtons.OK, MessageBoxIcon.Warning);
			} else {
				this.sourceFolder.Text = sourcePath;

				this.sourceVersionFolder = Path.Combine(sourcePath, FSEnvironment.TargetVersion.ToString());
				this.destinationVersionFolder = FSEnvironment.VersionFolder;
				this.destinationSettingsPath = Path.Combine(this.destinationVersionFolder, "Settings.ini");
				this.importButton.Enabled = true;
				this.importOptionsGroupBox.Enabled = true;
				this.ActiveControl = this.importButton;

				// Must run after the version folders above are set, because SetupOtherOptions and
				// SetupThumbnailOptions build their paths from them.
				this.SetupOptions();
			}
		}

		private void SetupOptions() {
			// A fresh dictionary is made each time a source folder is accepted. Without it,
			// picking a second folder would make Dictionary.Add throw on the keys added the first
			// time.
			this.pathDictionary = new Dictionary<string, PathRecord>();
			this.SetupProKeyOptions();
			this.SetupOtherOptions();
			this.SetupThumbnailOptions();
			this.SetupTextureOptions();
			this.SetupListerOptions();
		}
		/// <summary>
		/// Gives the checkbox one of three states: disabled when the source has no ListData folder;
		/// enabled but unchecked when the ListerSettings flag shows an earlier import (so the user
		/// can still re-import); otherwise enabled and checked.
		/// </summary>
		private void SetupListerOptions() {
			string fullPath = Path.Combine(sourcePath, "ListData");

			if (!Directory.Exists(fullPath)) {
				this.importListerOptions.Checked = false;
				this.importListerOptions.Enabled = false;
				this.importListerOptions.Text = "No Lister Settings found in source folders";
			} else {
				if (SYRITIAEnvironment.GlobalSettings.GetValue("IMPORT", "ListerSettings", false)) {
					this.importListerOptions.Checked = false;
					this.importListerOptions.Enabled = true;
					this.importListerOptions.Text = "Lister Settings already imported";
				} else {
					this.importListerOptions.Checked = true;
					this.importListerOptions.Enabled = true;
					this.importListerOptions.Text = "Lister Settings";
				}
			}
		}
		/// <summary>
		/// Lines_Def.txt is the only file checked here. The files and folders that
		/// ProcessGpTextures copies besides it are not tested at this point.
		/// </summary>
		private void SetupTextureOptions() {
			String filePath = Path.Combine(sourcePath, "Lines_Def.txt");
			
			if(!File.Exists(filePath)){
				this.importGpTextures.Enabled = false;
				this.importGpTextures.Checked = false;
				this.importGpTextures.Text = "No GP Textures data found in source folders";
				return;
			} else{

				if(SYRITIAEnvironment.GlobalSettings.GetValue("IMPORT", "GpTextures", false)){
					this.importGpTextures.Checked = false;
					this.importGpTextures.Enabled = true;
					this.importGpTextures.Text = "GP Textures already imported";
				} else{
					this.importGpTextures.Checked = true;
					this.importGpTextures.Enabled = true;
					this.importGpTextures.Text = "GP Textures";
				}
			}

		}
		/// <summary>
		/// Each record pairs a name relative to both version folders with a checkbox. The boolean
		/// is true for the two folder entries (apsf, GenericBuildings) and false for the five
		/// single files. The last argument is the display name used as the dictionary key.
		/// </summary>
		private void SetupOtherOptions() {
			PathRecord record = new PathRecord(this.sourceVersionFolder, this.destinationVersionFolder, "Settings.ini", false, "Settings");
			record.SetupCheckbox(this.importSettings);
			// Add throws ArgumentException if two records share a FriendlyName.
			this.pathDictionary.Add(record.FriendlyName, record);

			record = new PathRecord(this.sourceVersionFolder, this.destinationVersionFolder, "syritiaObjectList.dat", false, "Library Object Data");
			record.SetupCheckbox(this.importLibraryObjectData);
			this.pathDictionary.Add(record.FriendlyName, record);

			record = new PathRecord(this.sourceVersionFolder, this.destinationVersionFolder, "colors.dat", false, "Color Settings");
			record.SetupCheckbox(this.importColors);
			this.pathDictionary.Add(record.FriendlyName, record);

			record = new PathRecord(this.sourceVersionFolder, this.destinationVersionFolder, "parkingSpecs.dat", false, "Parking Specs");
			record.SetupCheckbox(this.importParkingSpecs);
			this.pathDictionary.Add(record.FriendlyName, record);
			
			record = new PathRecord(this.sourceVersionFolder, this.destinationVersionFolder, "taxiLinkDefaults.dat", false, "Taxilink Defaults");
			record.SetupCheckbox(this.importTaxiLinkDefaults);
			this.pathDictionary.Add(record.FriendlyName, record);

			record = new PathRecord(this.sourceVersionFolder, this.destinationVersionFolder, "apsf", true, "Project Settings Folder");
			record.SetupCheckbox(this.importProjectSettingsFiles);
			this.pathDictionary.Add(record.FriendlyName, record);
			
			record = new PathRecord(this.sourceVersionFolder, this.destinationVersionFolder, "GenericBuildings", true, "Generic Building Folder");
			record.SetupCheckbox(this.importGenericBuildings);
			this.pathDictionary.Add(record.FriendlyName, record);

		}
		/// <summary>
		/// ProKey goes under the running program's plugins folder, not the version folder. An
		/// existing destination copy disables the option, so ProcessProKey's overwrite flag only
		/// matters if the file appears after this check.
		/// </summary>
		private void SetupProKeyOptions() {
		
			this.sourceProkeyPath = Path.Combine(this.sourcePath, @"plugins\ProKey.dll");
			this.destinationProkeyPath = Path.Combine(Application.StartupPath, @"plugins\ProKey.dll");

			if (File.Exists(this.destinationProkeyPath)) {
				this.importProkey.Checked = false;
				this.importProkey.Text = "ProKey already in destination";
				this.importProkey.Enabled = false;
			} else {
				if (File.Exists(this.sourceProkeyPath)) {
					this.importProkey.Enabled = true;
					this.importProkey.Text = "ProKey";
					this.importProkey.Checked = true;
				} else {
					this.importProkey.Checked = false;
					this.importProkey.Text = "ProKey is not available in sourceBase";
					this.importProkey.Enabled = false;
				}
			}

		}
		
		/// <summary>
		/// Reads ThumbnailPath from the source Settings.ini, defaulting to
		/// sourceVersionFolder\Thumbs. The comparison is an exact string match, so the same folder
		/// written with different casing or a trailing backslash still counts as non-default and
		/// triggers the prompt.
		/// </summary>
		private void SetupThumbnailOptions() {
			sourceSettingsPath = Path.Combine(sourceVersionFolder, "Settings.ini");

			if (!File.Exists(sourceSettingsPath)) {
				this.importThumbnailFolder.Checked = false;
				this.importThumbnailFolder.Text = "No settings file in source folders";
				this.importThumbnailFolder.Enabled = false;
			} else {
				Ini iniFile = new Ini(sourceSettingsPath);
				String thumPath = Path.Combine(sourceVersionFolder, "Thumbs");
				sourceThumbsFolder = iniFile.GetValue("PATHS", "ThumbnailPath", thumPath);
				
				if (sourceThumbsFolder != thumPath) {
					// Yes copies the thumbnails into the new version's Thumbs folder; No keeps
					// pointing at the old folder. The form only offers YesNo buttons, so the
					// switch needs no other case.
					switch (MessageBox.Show("The source thumbnail folder is not the default folder.  You can choose whether to use this folder for the new version (SYRITIA will point to it and no thumbnails will be moved) or you can copy the thumbnails from that folder to the new version default thumbnail folder.\n" + String.Empty +
						"\nIf you want to copy the thumbnails into the new version then click Yes.  To have the new version use the existing folder then click No.",
						"Import Thumbnail Folder", MessageBoxButtons.YesNo, MessageBoxIcon.Information)) {
						case DialogResult.Yes:
							this.useExistingThumbsFolder = false;
							this.importThumbnailFolder.Text = "Thumbnail Folder";
							break;
						case DialogResult.No:
							this.useExistingThumbsFolder = true;
							this.importThumbnailFolder.Text = "Use existing thumbnail folder";
							break;
					}

					this.importThumbnailFolder.Checked = true;
					this.importThumbnailFolder.Enabled = true;
					return;
				} else {
					this.useExistingThumbsFolder = false;
					this.importThumbnailFolder.Checked = true;
					this.importThumbnailFolder.Text = "Thumbnail Folder";
					this.importThumbnailFolder.Enabled = true;
				}
			}
		}
		/// <summary>
		/// Returns false and shows a message when the source is missing or a copy throws. With
		/// backup set, a .bak of the existing destination is made only if none exists yet, so
		/// repeated imports keep the first backup. When the destination exists and overwrite is
		/// false, File.Copy throws IOException, which is reported and yields false.
		/// </summary>
		private bool CopyFile(String copySourcePath, String copyDesPath, Boolean overwrite, Boolean backup) {
			if (!File.Exists(copySourcePath)) {
				MessageBox.Show("Could not file file: " + copySourcePath + " on the source version so cannot be copied", "Import Settings and Data", MessageBoxButtons.OK, MessageBoxIcon.Information);
				return false;
			} else {
				try {
					if (backup) {
						String backupFilePath = copyDesPath + ".bak";

						if (!File.Exists(backupFilePath)) {
							if (File.Exists(copyDesPath)) {
								File.Copy(copyDesPath, backupFilePath, true);
							}
						}
					}

					if (!File.Exists(copyDesPath)) {
						File.Copy(copySourcePath, copyDesPath);
					} else {
						File.Copy(copySourcePath, copyDesPath, overwrite);
					}
				} catch (Exception e) {
					MessageBox.Show(e.Message);
					return false;
				}
				return true;
			}
		}
		/// <summary>
		/// Writes the source thumbnail folder path into G.Settings under PATHS/ThumbnailPath
		/// instead of moving any files.
		/// </summary>
		private bool CopyExistingThumbnailFolderPath() {
			G.Settings.SetValue("PATHS", "ThumbnailPath", this.sourceThumbsFolder);
			return true;
		}
		/// <summary>
		/// Creates destinationVersionFolder\Thumbs if it is missing and copies into it. Any
		/// exception is shown and turns into a false result.
		/// </summary>
		private bool CopyThumbnailFolder() {
			try {

				String newThumbPath = Path.Combine(this.destinationVersionFolder, "Thumbs");
				if (!Directory.Exists(newThumbPath)) {
					Directory.CreateDirectory(newThumbPath);
				}
				CopyFolder(new DirectoryInfo(this.sourceThumbsFolder), new DirectoryInfo(newThumbPath));

				return true;
			} catch (Exception e) {
				MessageBox.Show(e.Message);
				return false;
			}
		}
		/// <summary>
		/// Recurses through subfolders before copying the files at each level. Files that already
		/// exist in the target are skipped, never overwritten. A missing source folder shows a
		/// message and returns without throwing, so callers carry on.
		/// </summary>
		private void CopyFolder(DirectoryInfo source, DirectoryInfo target) {

			if (!Directory.Exists(source.FullName)) {
				MessageBox.Show("Could not find " + source.FullName);
				return;
			}
			foreach (DirectoryInfo dir in source.GetDirectories()) {
				String newFoldePath = Path.Combine(target.FullName, dir.Name);

				if (!Directory.Exists(newFoldePath)) {
					target.CreateSubdirectory(dir.Name);
				}

				CopyFolder(dir, new DirectoryInfo(newFoldePath));
			}

			foreach (FileInfo file in source.GetFiles()) {

				String newFilePath = Path.Combine(target.FullName, file.Name);

				if (!File.Exists(newFilePath)) {
					file.CopyTo(newFilePath);
				}
			}
		}
		/// <summary>
		/// Overwrite is true and backup false, so an existing plugin is replaced without a .bak.
		/// </summary>
		private Boolean ProcessProKey() {
			return this.CopyFile(this.sourceProkeyPath, this.destinationProkeyPath, true, false);
		}
		private Boolean ProcessThumbnails() {
			return this.useExistingThumbsFolder ? this.CopyExistingThumbnailFolderPath() : this.CopyThumbnailFolder();
   		}
		/// <summary>
		/// Copies four files into Application.StartupPath, overwriting each and keeping a one-time
		/// .bak, then merges the Textures and Textures_Dpy folders in. CopyFile results are not
		/// checked. The GpTextures flag set at the end makes SetupTextureOptions offer the option
		/// unchecked next time.
		/// </summary>
		private Boolean ProcessGpTextures() {

			String targetFolder = Application.StartupPath;
			String subFolder = "Lines_Def.txt";
			
			this.CopyFile(Path.Combine(this.sourcePath, subFolder), Path.Combine(targetFolder, subFolder), true, true);

			subFolder = "Texture_Def.txt";
			this.CopyFile(Path.Combine(this.sourcePath, subFolder), Path.Combine(targetFolder, subFolder), true, true);

			subFolder = "SYRITIA-GP.ini";
			this.CopyFile(Path.Combine(this.sourcePath, subFolder), Path.Combine(targetFolder, subFolder), true, true);

			subFolder = "SYRITIA-GP_Compile.ini";
			this.CopyFile(Path.Combine(this.sourcePath, subFolder), Path.Combine(targetFolder, subFolder), true, true);

			subFolder = "Textures";
			String fqPath = Path.Combine(targetFolder, subFolder);

			if (!Directory.Exists(fqPath)) {
				Directory.CreateDirectory(fqPath);
			}

			this.CopyFolder(new DirectoryInfo(Path.Combine(this.sourcePath, subFolder)), new DirectoryInfo(fqPath));

			subFolder = "Textures_Dpy";
			fqPath = Path.Combine(targetFolder, subFolder);

			if (!Directory.Exists(fqPath)) {
				Directory.CreateDirectory(fqPath);
			}

			this.CopyFolder(new DirectoryInfo(Path.Combine(this.sourcePath, subFolder)), new DirectoryInfo(fqPath));

			SYRITIAEnvironment.GlobalSettings.SetValue("IMPORT", "GpTextures", true);
			return true;
		}
		/// <summary>
		/// Merges ListData into the program folder, then sets the ListerSettings flag that
		/// SetupListerOptions reads.
		/// </summary>
		private Boolean ProcessListerSettings() {
			String targetFolder = Application.StartupPath;
			String subFolder = "ListData";

			this.CopyFolder(new DirectoryInfo(Path.Combine(this.sourcePath, subFolder)), new DirectoryInfo(Path.Combine(targetFolder, subFolder)));
			SYRITIAEnvironment.GlobalSettings.SetValue("IMPORT", "ListerSettings", true);

			return true;
		}
		/// <summary>
		/// Options run in a fixed order and their return values are ignored, so a failed item still
		/// leads to the completion message.
		/// </summary>
		private void OnImportButtonClick(object sender, EventArgs e) {

			Cursor = Cursors.WaitCursor;

			if (this.importProkey.Checked) {
				this.ProcessProKey();
			}
			if (this.importSettings.Checked) {
				// These keys must match the FriendlyName strings given in SetupOtherOptions.
				this.pathDictionary["Settings"].ExecuteImport();
			}
			if (this.importColors.Checked) {
				this.pathDictionary["Color Settings"].ExecuteImport();
			}
			if (this.importLibraryObjectData.Checked) {
				this.pathDictionary["Library Object Data"].ExecuteImport();
			}
			if (this.importParkingSpecs.Checked) {
				this.pathDictionary["Parking Specs"].ExecuteImport();
			}
			if (this.importTaxiLinkDefaults.Checked) {
				this.pathDictionary["Taxilink Defaults"].ExecuteImport();
			}
			if (this.importProjectSettingsFiles.Checked) {
				this.pathDictionary["Project Settings Folder"].ExecuteImport();
			}
			if (this.importGenericBuildings.Checked) {
				this.pathDictionary["Generic Building Folder"].ExecuteImport();
			}
			if (this.importThumbnailFolder.Checked) {
				this.ProcessThumbnails();
			}
			if (this.importGpTextures.Checked) {
				this.ProcessGpTextures();
			}
			if(this.importListerOptions.Checked){
				ProcessListerSettings();
			}

			Cursor = Cursors.Default;
			MessageBox.Show("The import of  your selected settings and data is complete.  " , "Import Settings and Data", MessageBoxButtons.OK, MessageBoxIcon.Information);
			
			// Reloading after the copies lets an imported Settings.ini replace G.Settings. Without
			// a destination file, G.Settings keeps its current object.
			if (File.Exists(this.destinationSettingsPath)) {
				G.Settings = new AMS.Profile.Ini(this.destinationSettingsPath);
			}
			
			this.DialogResult = DialogResult.OK;
			this.Close();
		}

		private void OnCancelButtonClick(object sender, EventArgs e) {
			this.DialogResult = DialogResult.Cancel;
			this.Close();
		}

		/// <summary>
		/// Enter anywhere in the form clicks Import, including while focus is on a checkbox.
		/// </summary>
		protected override bool ProcessCmdKey(ref Message msg, Keys keyData) {

			switch (keyData) {
				case Keys.Return:
					this.importButton.PerformClick();
					return true;
				default:
					return base.ProcessCmdKey(ref msg, keyData);
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.TextBox sourceFolder;
		private System.Windows.Forms.Label sourceMainFolderLabel;
		private System.Windows.Forms.GroupBox importOptionsGroupBox;
		private System.Windows.Forms.Button importButton;
		private System.Windows.Forms.Button cancelButton;
		private System.Windows.Forms.CheckBox importSettings;
		private System.Windows.Forms.CheckBox importProkey;
		/// <summary>
		/// Marked ThreeState in the designer, but the code here only ever sets Checked and reads
		/// Checked.
		/// </summary>
		private System.Windows.Forms.CheckBox importThumbnailFolder;
		private System.Windows.Forms.CheckBox importGenericBuildings;
		private System.Windows.Forms.CheckBox importProjectSettingsFiles;
		private System.Windows.Forms.CheckBox importTaxiLinkDefaults;
		private System.Windows.Forms.CheckBox importParkingSpecs;
		private System.Windows.Forms.CheckBox importColors;
		private System.Windows.Forms.CheckBox importLibraryObjectData;
		private System.Windows.Forms.CheckBox importGpTextures;
		private System.Windows.Forms.CheckBox importListerOptions;
		private System.Windows.Forms.Button findSourceFolderButton;

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		void InitializeComponent() {
			this.sourceFolder = new System.Windows.Forms.TextBox();
			this.sourceMainFolderLabel = new System.Windows.Forms.Label();
			this.importOptionsGroupBox = new System.Windows.Forms.GroupBox();
			this.importListerOptions = new System.Windows.Forms.CheckBox();
			this.importGpTextures = new System.Windows.Forms.CheckBox();
			this.importThumbnailFolder = new System.Windows.Forms.CheckBox();
			this.importGenericBuildings = new System.Windows.Forms.CheckBox();
			this.importProjectSettingsFiles = new System.Windows.Forms.CheckBox();
			this.importTaxiLinkDefaults = new System.Windows.Forms.CheckBox();
			this.importParkingSpecs = new System.Windows.Forms.CheckBox();
			this.importColors = new System.Windows.Forms.CheckBox();
			this.importLibraryObjectData = new System.Windows.Forms.CheckBox();
			this.importSettings = new System.Windows.Forms.CheckBox();
			this.importProkey = new System.Windows.Forms.CheckBox();
			this.importButton = new System.Windows.Forms.Button();
			this.cancelButton = new System.Windows.Forms.Button();
			this.findSourceFolderButton = new System.Windows.Forms.Button();
			this.importOptionsGroupBox.SuspendLayout();
			this.SuspendLayout();
			// 
			// sourceFolder
			// 
			this.sourceFolder.Location = new System.Drawing.Point(26, 33);
			this.sourceFolder.Name = "sourceFolder";
			this.sourceFolder.ReadOnly = true;
			this.sourceFolder.Size = new System.Drawing.Size(407, 22);
			this.sourceFolder.TabIndex = 1;
			// 
			// sourceMainFolderLabel
			// 
			this.sourceMainFolderLabel.AutoSize = true;
			this.sourceMainFolderLabel.Location = new System.Drawing.Point(26, 10);
			this.sourceMainFolderLabel.Name = "sourceMainFolderLabel";
			this.sourceMainFolderLabel.Size = new System.Drawing.Size(183, 17);
			this.sourceMainFolderLabel.TabIndex = 2;
			this.sourceMainFolderLabel.Text = "Source Version Main Folder";
			// 
			// importOptionsGroupBox
			// 
			this.importOptionsGroupBox.Controls.Add(this.importListerOptions);
			this.importOptionsGroupBox.Controls.Add(this.importGpTextures);
			this.importOptionsGroupBox.Controls.Add(this.importThumbnailFolder);
			this.importOptionsGroupBox.Controls.Add(this.importGenericBuildings);
			this.importOptionsGroupBox.Controls.Add(this.importProjectSettingsFiles);
			this.importOptionsGroupBox.Controls.Add(this.importTaxiLinkDefaults);
			this.importOptionsGroupBox.Controls.Add(this.importParkingSpecs);
			this.importOptionsGroupBox.Controls.Add(this.importColors);
			this.importOptionsGroupBox.Controls.Add(this.importLibraryObjectData);
			this.importOptionsGroupBox.Controls.Add(this.importSettings);
			this.importOptionsGroupBox.Controls.Add(this.importProkey);
			this.importOptionsGroupBox.Location = new System.Drawing.Point(29, 61);
			this.importOptionsGroupBox.Name = "importOptionsGroupBox";
			this.importOptionsGroupBox.Size = new System.Drawing.Size(450, 334);
			this.importOptionsGroupBox.TabIndex = 3;
			this.importOptionsGroupBox.TabStop = false;
			this.importOptionsGroupBox.Text = "Import Options";
			// 
			// importListerOptions
			// 
			this.importListerOptions.AutoSize = true;
			this.importListerOptions.Location = new System.Drawing.Point(71, 228);
			this.importListerOptions.Name = "importListerOptions";
			this.importListerOptions.Size = new System.Drawing.Size(120, 21);
			this.importListerOptions.TabIndex = 16;
			this.importListerOptions.Text = "Lister Settings";
			this.importListerOptions.UseVisualStyleBackColor = true;
			// 
			// importGpTextures
			// 
			this.importGpTextures.AutoSize = true;
			this.importGpTextures.Location = new System.Drawing.Point(71, 297);
			this.importGpTextures.Name = "importGpTextures";
			this.importGpTextures.Size = new System.Drawing.Size(109, 21);
			this.importGpTextures.TabIndex = 15;
			this.importGpTextures.Text = "GP Textures";
			this.importGpTextures.UseVisualStyleBackColor = true;
			// 
			// importThumbnailFolder
			// 
			this.importThumbnailFolder.AutoSize = true;
			this.importThumbnailFolder.Location = new System.Drawing.Point(71, 274);
			this.importThumbnailFolder.Name = "importThumbnailFolder";
			this.importThumbnailFolder.Size = new System.Drawing.Size(140, 21);
			this.importThumbnailFolder.TabIndex = 14;
			this.importThumbnailFolder.Text = "Thumbnail Folder";
			this.importThumbnailFolder.ThreeState = true;
			this.importThumbnailFolder.UseVisualStyleBackColor = true;
			// 
			// importGenericBuildings
			// 
			this.importGenericBuildings.AutoSize = true;
			this.importGenericBuildings.Location = new System.Drawing.Point(71, 251);
			this.importGenericBuildings.Name = "importGenericBuildings";
			this.importGenericBuildings.Size = new System.Drawing.Size(141, 21);
			this.importGenericBuildings.TabIndex = 13;
			this.importGenericBuildings.Text = "Generic Buildings";
			this.importGenericBuildings.UseVisualStyleBackColor = true;
			// 
			// importProjectSettingsFiles
			// 
			this.importProjectSettingsFiles.AutoSize = true;
			this.importProjectSettingsFiles.Location = new System.Drawing.Point(71, 205);
			this.importProjectSettingsFiles.Name = "importProjectSettingsFiles";
			this.importProjectSettingsFiles.Size = new System.Drawing.Size(162, 21);
			this.importProjectSettingsFiles.TabIndex = 12;
			this.importProjectSettingsFiles.Text = "Project Settings Files";
			this.importProjectSettingsFiles.UseVisualStyleBackColor = true;
			// 
			// importTaxiLinkDefaults
			// 
			this.importTaxiLinkDefaults.AutoSize = true;
			this.importTaxiLinkDefaults.Location = new System.Drawing.Point(71, 162);
			this.importTaxiLinkDefaults.Name = "importTaxiLinkDefaults";
			this.importTaxiLinkDefaults.Size = new System.Drawing.Size(190, 21);
			this.importTaxiLinkDefaults.TabIndex = 11;
			this.importTaxiLinkDefaults.Text = "Taxi Link Default Settings";
			this.importTaxiLinkDefaults.UseVisualStyleBackColor = true;
			// 
			// importParkingSpecs
			// 
			this.importParkingSpecs.AutoSize = true;
			this.importParkingSpecs.Location = new System.Drawing.Point(71, 137);
			this.importParkingSpecs.Name = "importParkingSpecs";
			this.importParkingSpecs.Size = new System.Drawing.Size(218, 21);
			this.importParkingSpecs.TabIndex = 10;
			this.importParkingSpecs.Text = "Parking Specs (Airline Codes)";
			this.importParkingSpecs.UseVisualStyleBackColor = true;
			// 
			// importColors
			// 
			this.importColors.AutoSize = true;
			this.importColors.Location = new System.Drawing.Point(71, 87);
			this.importColors.Name = "importColors";
			this.importColors.Size = new System.Drawing.Size(118, 21);
			this.importColors.TabIndex = 9;
			this.importColors.Text = "Color Settings";
			this.importColors.UseVisualStyleBackColor = true;
			// 
			// importLibraryObjectData
			// 
			this.importLibraryObjectData.AutoSize = true;
			this.importLibraryObjectData.Location = new System.Drawing.Point(71, 112);
			this.importLibraryObjectData.Name = "importLibraryObjectData";
			this.importLibraryObjectData.Size = new System.Drawing.Size(153, 21);
			this.importLibraryObjectData.TabIndex = 8;
			this.importLibraryObjectData.Text = "Library Object Data";
			this.importLibraryObjectData.UseVisualStyleBackColor = true;
			// 
			// importSettings
			// 
			this.importSettings.AutoSize = true;
			this.importSettings.Location = new System.Drawing.Point(71, 49);
			this.importSettings.Name = "importSettings";
			this.importSettings.Size = new System.Drawing.Size(81, 21);
			this.importSettings.TabIndex = 1;
			this.importSettings.Text = "Settings";
			this.importSettings.UseVisualStyleBackColor = true;
			// 
			// importProkey
			// 
			this.importProkey.AutoSize = true;
			this.importProkey.Location = new System.Drawing.Point(71, 25);
			this.importProkey.Name = "importProkey";
			this.importProkey.Size = new System.Drawing.Size(76, 21);
			this.importProkey.TabIndex = 0;
			this.importProkey.Text = "ProKey";
			this.importProkey.UseVisualStyleBackColor = true;
			// 
			// importButton
			// 
			this.importButton.Location = new System.Drawing.Point(29, 410);
			this.importButton.Name = "importButton";
			this.importButton.Size = new System.Drawing.Size(75, 25);
			this.importButton.TabIndex = 4;
			this.importButton.Text = "Import";
			this.importButton.UseVisualStyleBackColor = true;
			this.importButton.Click += new System.EventHandler(this.OnImportButtonClick);
			// 
			// cancelButton
			// 
			this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cancelButton.Location = new System.Drawing.Point(404, 410);
			this.cancelButton.Name = "cancelButton";
			this.cancelButton.Size = new System.Drawing.Size(75, 25);
			this.cancelButton.TabIndex = 5;
			this.cancelButton.Text = "Cancel";
			this.cancelButton.UseVisualStyleBackColor = true;
			this.cancelButton.Click += new System.EventHandler(this.OnCancelButtonClick);
			// 
			// findSourceFolderButton
			// 
			this.findSourceFolderButton.Location = new System.Drawing.Point(440, 31);
			this.findSourceFolderButton.Name = "findSourceFolderButton";
			this.findSourceFolderButton.Size = new System.Drawing.Size(40, 25);
			this.findSourceFolderButton.TabIndex = 6;
			this.findSourceFolderButton.Text = "...";
			this.findSourceFolderButton.UseVisualStyleBackColor = true;
			this.findSourceFolderButton.Click += new System.EventHandler(this.OnGetSourceFolderClick);
			// 
			// ImportSettingsAndData
			// 
			this.AcceptButton = this.importButton;
			this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.cancelButton;
			this.ClientSize = new System.Drawing.Size(525, 465);
			this.Controls.Add(this.findSourceFolderButton);
			this.Controls.Add(this.cancelButton);
			this.Controls.Add(this.importButton);
			this.Controls.Add(this.importOptionsGroupBox);
			this.Controls.Add(this.sourceMainFolderLabel);
			this.Controls.Add(this.sourceFolder);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ImportSettingsAndData";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Import Settings And Data";
			this.importOptionsGroupBox.ResumeLayout(false);
			this.importOptionsGroupBox.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion
	}
}
