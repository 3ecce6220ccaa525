/*
 * Shows and edits the current project's compile options: where compiled files go, where XML is
 * saved after a compile, split compiling, and which parts of the project compile. The constructor
 * builds the controls and then copies values from G.CurrentProjectSettings into them. Radio-button
 * CheckedChanged handlers keep two display folders in step with the selected options. The Close
 * button writes everything back through SaveProjectOptions. Folders the user picks are held apart
 * from the displayed folders, so switching options does not lose them, and SettingsChanged reports
 * whether anything changed after loading.
 */
using System;
using System.Windows.Forms;
using WelnoVex.General.Enums;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.AirportDesignEditor.Properties;
using CheckState = WelnoVex.General.Enums.CheckState;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>
    /// Edits exist only in the controls and the four folder fields until OnSaveClick runs, so
    /// closing the form any other way writes nothing to G.CurrentProjectSettings.
    /// </summary>
    public class ProjectPropertiesAdvancedCompileOptions : Form
    {
        #region Fields
        /// <summary>
        /// Set by every option handler and folder pick, then reset at the end of LoadProjectOptions
        /// so that changes made while loading the controls do not count.
        /// </summary>
        private bool settingsChanged;
        /// <summary>
        /// True only while LoadProjectOptions is running.
        /// </summary>
        private bool loading;
        /// <summary>
        /// The compile folder currently shown. It follows the selected compile option and is never
        /// saved itself.
        /// </summary>
        private string currentCompileFolder;
        /// <summary>
        /// The folder last picked for "To Specific Folder". It is kept while other options are
        /// selected and saved as CustomCompileFolder.
        /// </summary>
        private string currentCustomCompileFolder;
        /// <summary>
        /// The XML folder currently shown. It is empty for "Don't Save" and follows the compile
        /// folder for "With Bgl File".
        /// </summary>
        private string currentXmlFolder;
        /// <summary>
        /// The folder last picked for XML, saved as CustomXmlFolder.
        /// </summary>
        private string currentCustomXmlFolder;

        private Button save;
        private CheckBox splitCompile;
        private Button helpButton;
        private GroupBox saveAmlGroupBox;
        private RadioButton saveXmlToFolderButton;
        private RadioButton saveXmlWithBglButton;
        private RadioButton saveXmlWithProjectButton;
        private RadioButton saveXmlNoButton;
        private Button setDefaultXmlSaveFolder;
        private TextBox customSaveXmlFolder;
        private Button setDefaultCompileFolder;
        private TextBox customCompileFolder;
        private GroupBox groupBox;
        private RadioButton compileToCustomFolderButton;
        private RadioButton compileToAddonSceneryButton;
        private RadioButton compileWithProjectFileButton;
        private CheckBox compileAirportAndScenery;
        private CheckBox compileTerrain;
        private GroupBox conditionalCompileGroup;
        private CheckBox compileCustomGP;
        private CheckBox compilePreLoad;
        private CheckBox compileUnknownLibObj;
        private CheckBox keepCvxFile;
        private System.ComponentModel.IContainer components = null;
        #endregion


        #region Constructor
        public ProjectPropertiesAdvancedCompileOptions()
        {
            this.InitializeComponent();

            // This must run after InitializeComponent, because loading sets Checked on controls
            // that have to exist and have their handlers attached.
            this.LoadProjectOptions();
        }
        #endregion


        #region Form Displaying Methods
        private void LoadProjectOptions()
        {
            this.loading = true;

            // Set up the Compile where and Save Xml where options
            this.LoadSaveXmlAfterCompileOptions();
            // Setting Checked on the radio buttons fires their CheckedChanged handlers, which
            // overwrite the folder fields and set settingsChanged. The values read from settings
            // just below replace those folders afterwards.
            this.LoadCompileLocationOptions();
            this.LoadCulo();
            this.LoadKeepCvxFile();

            this.currentCompileFolder = G.CurrentProjectSettings.CompileFolder;
            this.currentCustomCompileFolder = G.CurrentProjectSettings.CustomCompileFolder;
            this.currentXmlFolder = G.CurrentProjectSettings.XmlFolder;
            this.currentCustomXmlFolder = G.CurrentProjectSettings.CustomXmlFolder;
            this.GenerateFolderText();

            // This runs after the folder text is built, because forcing "With Project File" fires
            // that button's handler, which replaces the shown compile folder with the project
            // folder.
            this.CheckThatAddonSceneryPathExists();

            this.splitCompile.Checked = G.CurrentProjectSettings.SplitCompile;

            if (G.ProKeyActive)
            {
                this.SetupConditionalCompileWithProKey();
            }
            else
            {
                this.SetupConditionalCompileNoProKey();
            }
            this.conditionalCompileGroup.Enabled = G.ProKeyActive;

            // The load steps above have all set this through the Set*EnabledState calls and the
            // checkbox handlers, so it is cleared here to report only edits the user makes.
            this.settingsChanged = false;
            this.loading = false;
        }

        /// <summary>
        /// When no Addon Scenery folder is found, the option is disabled and a project that was set
        /// to compile there is switched to compiling beside its project file.
        /// </summary>
        private void CheckThatAddonSceneryPathExists()
        {
            bool addonSceneryExists = Paths.AddonSceneryFolderFound;

            this.compileToAddonSceneryButton.Enabled = addonSceneryExists;
            if (!addonSceneryExists)
            {
                G.DefaultProjectSettings.CompileLocation = CompileLocation.WithProjectFile;
                if (this.compileToAddonSceneryButton.Checked)
                {
                    this.compileWithProjectFileButton.Checked = true;
                }
            }
        }

        /// <summary>
        /// Each checkbox whose content the project lacks is disabled and cleared, so
        /// SaveProjectOptions stores false for it. For example, a project with no terrain objects
        /// saves CompileTerrain as false whatever it held before.
        /// </summary>
        private void SetupConditionalCompileWithProKey()
        {
            this.conditionalCompileGroup.Enabled = true;
            this.compileAirportAndScenery.Enabled = true;
            this.compileAirportAndScenery.Checked = G.CurrentProjectSettings.CompileAirport;

            if (CompilerServices.ProjectHasCustomGpObjects())
            {
                this.compileCustomGP.Enabled = true;
                this.compileCustomGP.Checked = G.CurrentProjectSettings.CompileGP;
            }
            else
            {
                this.compileCustomGP.Enabled = false;
                this.compileCustomGP.Checked = false;
            }

            if (CompilerServices.ProjectHasPreLoadProperties())
            {
                this.compilePreLoad.Enabled = true;
                this.compilePreLoad.Checked = G.CurrentProjectSettings.CompilePreLoad;
            }
            else
            {
                this.compilePreLoad.Enabled = false;
                this.compilePreLoad.Checked = false;
            }

            if (CompilerServices.ProjectHasTerrainObjects())
            {
                this.compileTerrain.Enabled = true;
                this.compileTerrain.Checked = G.CurrentProjectSettings.CompileTerrain;
            }
            else
            {
                this.compileTerrain.Enabled = false;
                this.compileTerrain.Checked = false;
            }
        }
        /// <summary>
        /// Without the pro key, all four parts are checked and locked, so saving always stores true
        /// for each of them.
        /// </summary>
        private void SetupConditionalCompileNoProKey()
        {
            this.conditionalCompileGroup.Enabled = false;
            this.compileAirportAndScenery.Checked = true;
            this.compileCustomGP.Checked = true;
            this.compilePreLoad.Checked = true;
            this.compileTerrain.Checked = true;
        }

        /// <summary>
        /// The read-only boxes show the effective folders rather than the picked custom ones. For
        /// example, with "With Project File" selected, the project folder is shown even when a
        /// custom folder was picked earlier.
        /// </summary>
        private void GenerateFolderText()
        {
            this.customCompileFolder.Text = this.currentCompileFolder;

            this.customSaveXmlFolder.Text = this.currentXmlFolder;
        }

        private void LoadCulo()
        {
            // The CVX option is hidden when the target is FSXSE. Its value is still loaded and
            // saved.
            if (FSEnvironment.TargetVersion == FSVersion.FSXSE)
            {
                this.keepCvxFile.Visible = false;
            }
            else
            {
                this.keepCvxFile.Visible = true;
            }
            // NotSet loads as an enabled, cleared box and True as a checked one.
            // False also disables the box, which Save then skips.
            switch (G.CurrentProjectSettings.CompileUnknownLibraryObjects)
            {
                case CheckState.NotSet:
                    this.compileUnknownLibObj.Checked = false;
                    break;
                case CheckState.True:
                    this.compileUnknownLibObj.Checked = true;
                    break;
                case CheckState.False:
                    this.compileUnknownLibObj.Checked = false;
                    this.compileUnknownLibObj.Enabled = false;
                    break;
            }
        }

        /// <summary>
        /// This follows the same three-state rule as LoadCulo: NotSet gives an enabled, cleared
        /// box, True a checked one, and False a disabled one that SaveProjectOptions leaves
        /// untouched.
        /// </summary>
        private void LoadKeepCvxFile()
        {
            switch (G.CurrentProjectSettings.KeepRedundantCvxFile)
            {
                case CheckState.NotSet:
                    this.keepCvxFile.Checked = false;
                    break;
                case CheckState.True:
                    this.keepCvxFile.Checked = true;
                    break;
                case CheckState.False:
                    this.keepCvxFile.Checked = false;
                    this.keepCvxFile.Enabled = false;
                    break;
            }
        }

        private void LoadCompileLocationOptions()
        {
            switch (G.CurrentProjectSettings.CompileLocation)
            {
                case CompileLocation.WithProjectFile:
                    this.compileWithProjectFileButton.Checked = true;
                    this.SetCompileToFolderEnabledState(false);
                    break;
                case CompileLocation.AddonSceneryFolder:
                    this.compileToAddonSceneryButton.Checked = true;
                    this.SetCompileToFolderEnabledState(false);
                    break;
                case CompileLocation.ToCustomFolder:
                    this.compileToCustomFolderButton.Checked = true;
                    this.SetCompileToFolderEnabledState(true);
                    break;
            }
        }

        private void LoadSaveXmlAfterCompileOptions()
        {
            switch (G.CurrentProjectSettings.SaveXmlAfterCompile)
            {
                case SaveXml.No:
                    this.saveXmlNoButton.Checked = true;
                    this.SetXmlFolderEnabledState(false);
                    break;
                case SaveXml.WithProjectFile:
                    this.saveXmlWithProjectButton.Checked = true;
                    this.SetXmlFolderEnabledState(false);
                    break;
                case SaveXml.WithBglFile:
                    this.saveXmlWithBglButton.Checked = true;
                    this.SetXmlFolderEnabledState(false);
                    break;
                case SaveXml.ToCustomFolder:
                    this.saveXmlToFolderButton.Checked = true;
                    this.SetXmlFolderEnabledState(true);
                    break;
            }
        }

        /// <summary>
        /// Only "To Specific Folder" enables the folder-picker button. Each call also marks the
        /// settings changed and refreshes both folder boxes.
        /// </summary>
        private void SetCompileToFolderEnabledState(bool enabled)
        {
            this.setDefaultCompileFolder.Enabled = enabled;
            this.settingsChanged = true;
            this.GenerateFolderText();
        }

        private void SetXmlFolderEnabledState(bool enabled)
        {
            this.setDefaultXmlSaveFolder.Enabled = enabled;
            this.settingsChanged = true;
            this.GenerateFolderText();
        }

        #endregion


        #region Saving Methods
        /// <summary>
        /// A disabled three-state box keeps its stored False. An enabled box saves only True or
        /// NotSet, so False is never written from here.
        /// </summary>
        private void SaveProjectOptions()
        {
            if (this.keepCvxFile.Enabled)
            {
                G.CurrentProjectSettings.KeepRedundantCvxFile = this.keepCvxFile.Checked ? CheckState.True : CheckState.NotSet;
            }
            if (this.compileUnknownLibObj.Enabled)
            {
                G.CurrentProjectSettings.CompileUnknownLibraryObjects = this.compileUnknownLibObj.Checked ? CheckState.True : CheckState.NotSet;
            }
            // The radio buttons are tested in a fixed order. If none of the three tested XML
            // buttons is checked, the result falls back to No; for compile location, the fallback
            // is the custom folder.
            SaveXml saveXml;
            if (this.saveXmlWithBglButton.Checked)
            {
                saveXml = SaveXml.WithBglFile;
            }
            else if (this.saveXmlWithProjectButton.Checked)
            {
                saveXml = SaveXml.WithProjectFile;
            }
            else if (this.saveXmlToFolderButton.Checked)
            {
                saveXml = SaveXml.ToCustomFolder;
            }
            else
            {
                saveXml = SaveXml.No;
            }
            CompileLocation compileLocation;
            if (this.compileToAddonSceneryButton.Checked)
            {
                compileLocation = CompileLocation.AddonSceneryFolder;
            }
            else if (this.compileWithProjectFileButton.Checked)
            {
                compileLocation = CompileLocation.WithProjectFile;
            }
            else
            {
                compileLocation = CompileLocation.ToCustomFolder;
            }
            G.CurrentProjectSettings.CompileLocation = compileLocation;
            // The picked custom folders are saved even when another location is selected, so they
            // come back on the next load.
            G.CurrentProjectSettings.CustomCompileFolder = this.currentCustomCompileFolder;

            G.CurrentProjectSettings.SaveXmlAfterCompile = saveXml;
            G.CurrentProjectSettings.CustomXmlFolder = this.currentCustomXmlFolder;

            G.CurrentProjectSettings.SplitCompile = this.splitCompile.Checked;
            G.CurrentProjectSettings.CompileAirport = this.compileAirportAndScenery.Checked;
            G.CurrentProjectSettings.CompileGP = this.compileCustomGP.Checked;
            G.CurrentProjectSettings.CompileTerrain = this.compileTerrain.Checked;
            G.CurrentProjectSettings.CompilePreLoad = this.compilePreLoad.Checked;
        }
        #endregion


        #region Event Handling Methods
        /// <summary>
        /// The button is the form's AcceptButton and CancelButton, and the control box is hidden.
        /// Enter, Escape and the "Close" button all come through here, so closing the dialog always
        /// saves.
        /// </summary>
        private void OnSaveClick(object sender, EventArgs e)
        {
            this.SaveProjectOptions();
            this.Close();
        }
        private void OnHelpButtonClick(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// CheckedChanged also fires when a button is cleared, so these compile-location handlers
        /// run when leaving an option as well as when choosing it.
        /// </summary>
        private void OnCompileWithProjectFileButtonCheckedChanged(object sender, EventArgs e)
        {
            this.currentCompileFolder = G.CurrentProjectSettings.ProjectFolder;
            this.UpdateXmlFolderFromCompileFolder();
            this.SetCompileToFolderEnabledState(false);
        }
        private void OnCompileToAddonSceneryButtonCheckedChanged(object sender, EventArgs e)
        {
            // The path is built under the simulator root. For example, an FsPath of "D:\Sim" gives
            // "D:\Sim\Addon Scenery\scenery".
            this.currentCompileFolder = System.IO.Path.Combine(Paths.FsPath, "Addon Scenery\\scenery");
            this.UpdateXmlFolderFromCompileFolder();
            this.SetCompileToFolderEnabledState(false);
        }
        private void OnCompileToCustomFolderButtonCheckedChanged(object sender, EventArgs e)
        {
            this.currentCompileFolder = this.currentCustomCompileFolder;
            this.UpdateXmlFolderFromCompileFolder();
            this.SetCompileToFolderEnabledState(true);
        }

        /// <summary>
        /// The XML folder follows the compile folder only while "With Bgl File" is selected. Other
        /// XML options keep their own folder.
        /// </summary>
        private void UpdateXmlFolderFromCompileFolder()
        {
            if (this.saveXmlWithBglButton.Checked)
            {
                this.currentXmlFolder = this.currentCompileFolder;
            }
        }

        private void OnSaveXmlNoButtonCheckedChanged(object sender, EventArgs e)
        {
            // "Don't Save" has no folder, so the XML box is shown empty.
            this.currentXmlFolder = string.Empty;
            this.SetXmlFolderEnabledState(false);
        }
        private void OnSaveXmlWithProjectButtonCheckedChanged(object sender, EventArgs e)
        {
            this.currentXmlFolder = G.CurrentProjectSettings.ProjectFolder;
            this.SetXmlFolderEnabledState(false);
        }
        private void OnSaveXmlWithBglButtonCheckedChanged(object sender, EventArgs e)
        {
            this.currentXmlFolder = this.currentCompileFolder;
            this.SetXmlFolderEnabledState(false);
        }
        private void OnSaveXmlToFolderButtonCheckedChanged(object sender, EventArgs e)
        {
            this.currentXmlFolder = this.currentCustomXmlFolder;
            this.SetXmlFolderEnabledState(true);
        }

        /// <summary>
        /// Any dialog result other than Cancel is taken as a choice. The picked path becomes both
        /// the remembered custom folder and the shown compile folder.
        /// </summary>
        private void OnSetDefaultCompileFolderClick(object sender, EventArgs e)
        {
            GetPathArgs args = DialogHelper.GetFolder("Select Compile To Folder", this.currentCustomCompileFolder);
            if (args.Result != DialogResult.Cancel)
            {
                this.currentCustomCompileFolder = args.SelectedPath;
                this.currentCompileFolder = args.SelectedPath;
                this.UpdateXmlFolderFromCompileFolder();
                this.settingsChanged = true;
                this.GenerateFolderText();
            }
        }

        private void OnSetDefaultXmlSaveFolderClick(object sender, EventArgs e)
        {
            // The picker starts at the XML folder now shown, which may be the project or compile
            // folder rather than the last custom pick.
            GetPathArgs args = DialogHelper.GetFolder("Select Xml Save Folder", this.customSaveXmlFolder.Text);
            if (args.Result != DialogResult.Cancel)
            {
                this.currentCustomXmlFolder = args.SelectedPath;
                this.currentXmlFolder = args.SelectedPath;
                this.settingsChanged = true;
                this.GenerateFolderText();
            }
        }

        /// <summary>
        /// The read-only box can be narrower than a long path, so hovering shows the full text for
        /// two seconds.
        /// </summary>
        private void OnCustomCompileFolderMouseHover(object sender, EventArgs e)
        {
            ToolTip toolTip = new ToolTip();
            toolTip.Show(this.customCompileFolder.Text, this.customCompileFolder, 100, 20, 2000); // message, control, offset from control x, offset from control y, duration
        }

        private void OnCustomSaveXmlFolderMouseHover(object sender, EventArgs e)
        {
            ToolTip toolTip = new ToolTip();
            toolTip.Show(this.customSaveXmlFolder.Text, this.customSaveXmlFolder, 100, 20, 2000); // message, control, offset from control x, offset from control y, duration
        }

        /// <summary>
        /// The split-compile checkbox and the four conditional-compile checkboxes all share this
        /// handler.
        /// </summary>
        private void OnConditionalCompileOptionCheckedChanged(object sender, EventArgs e)
        {
            this.settingsChanged = true;
        }

        private void OnCompileUnknownLibObjCheckedChanged(object sender, EventArgs e)
        {
            this.settingsChanged = true;
        }

        private void OnKeepCvxFileCheckedChanged(object sender, EventArgs e)
        {
            this.settingsChanged = true;
        }
        #endregion


        #region Properties
        /// <summary>
        /// Read by the caller after the form closes to decide whether the project settings were
        /// altered. Choosing an option and then switching back still leaves this true.
        /// </summary>
        public bool SettingsChanged
        {
            get { return this.settingsChanged; }
        }
        #endregion


        #region Designer
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The layout is built here, and each control's event handler is attached. The help button
        /// is created hidden, and the save button is labelled "Close".
        /// </summary>
        private void InitializeComponent()
        {
            this.save = new Button();
            this.splitCompile = new CheckBox();
            this.helpButton = new Button();
            this.saveAmlGroupBox = new GroupBox();
            this.saveXmlToFolderButton = new RadioButton();
            this.saveXmlWithBglButton = new RadioButton();
            this.saveXmlWithProjectButton = new RadioButton();
            this.setDefaultXmlSaveFolder = new Button();
            this.customSaveXmlFolder = new TextBox();
            this.saveXmlNoButton = new RadioButton();
            this.setDefaultCompileFolder = new Button();
            this.customCompileFolder = new TextBox();
            this.groupBox = new GroupBox();
            this.compileToCustomFolderButton = new RadioButton();
            this.compileToAddonSceneryButton = new RadioButton();
            this.compileWithProjectFileButton = new RadioButton();
            this.compileAirportAndScenery = new CheckBox();
            this.compileTerrain = new CheckBox();
            this.conditionalCompileGroup = new GroupBox();
            this.compilePreLoad = new CheckBox();
            this.compileCustomGP = new CheckBox();
            this.compileUnknownLibObj = new CheckBox();
            this.keepCvxFile = new CheckBox();
            this.saveAmlGroupBox.SuspendLayout();
            this.groupBox.SuspendLayout();
            this.conditionalCompileGroup.SuspendLayout();
            this.SuspendLayout();
            // 
            // save
            // 
            this.save.DialogResult = DialogResult.Cancel;
            this.save.Location = new System.Drawing.Point(24, 460);
            this.save.Name = "save";
            this.save.Size = new System.Drawing.Size(75, 31);
            this.save.TabIndex = 27;
            this.save.Text = "Close";
            this.save.UseVisualStyleBackColor = true;
            this.save.Click += new EventHandler(this.OnSaveClick);
            // 
            // splitCompile
            // 
            this.splitCompile.AutoSize = true;
            this.splitCompile.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.splitCompile.Location = new System.Drawing.Point(150, 287);
            this.splitCompile.Name = "splitCompile";
            this.splitCompile.Size = new System.Drawing.Size(318, 21);
            this.splitCompile.TabIndex = 29;
            this.splitCompile.Text = "Compile Separate Airport and Object Bgl Files";
            this.splitCompile.UseVisualStyleBackColor = true;
            this.splitCompile.CheckedChanged += new EventHandler(this.OnConditionalCompileOptionCheckedChanged);
            // 
            // helpButton
            // 
            this.helpButton.BackColor = System.Drawing.SystemColors.Control;
            this.helpButton.Image = Resources.Help1;
            this.helpButton.Location = new System.Drawing.Point(443, 460);
            this.helpButton.Name = "helpButton";
            this.helpButton.Size = new System.Drawing.Size(27, 25);
            this.helpButton.TabIndex = 30;
            this.helpButton.UseVisualStyleBackColor = false;
            this.helpButton.Visible = false;
            this.helpButton.Click += new EventHandler(this.OnHelpButtonClick);
            // 
            // saveAmlGroupBox
            // 
            this.saveAmlGroupBox.Controls.Add(this.saveXmlToFolderButton);
            this.saveAmlGroupBox.Controls.Add(this.saveXmlWithBglButton);
            this.saveAmlGroupBox.Controls.Add(this.saveXmlWithProjectButton);
            this.saveAmlGroupBox.Controls.Add(this.setDefaultXmlSaveFolder);
            this.saveAmlGroupBox.Controls.Add(this.customSaveXmlFolder);
            this.saveAmlGroupBox.Controls.Add(this.saveXmlNoButton);
            this.saveAmlGroupBox.Location = new System.Drawing.Point(18, 153);
            this.saveAmlGroupBox.Name = "saveAmlGroupBox";
            this.saveAmlGroupBox.Size = new System.Drawing.Size(465, 118);
            this.saveAmlGroupBox.TabIndex = 78;
            this.saveAmlGroupBox.TabStop = false;
            this.saveAmlGroupBox.Text = "Save Xml:";
            // 
            // saveXmlToFolderButton
            // 
            this.saveXmlToFolderButton.AutoSize = true;
            this.saveXmlToFolderButton.ImeMode = ImeMode.NoControl;
            this.saveXmlToFolderButton.Location = new System.Drawing.Point(158, 52);
            this.saveXmlToFolderButton.Name = "saveXmlToFolderButton";
            this.saveXmlToFolderButton.Size = new System.Drawing.Size(143, 21);
            this.saveXmlToFolderButton.TabIndex = 3;
            this.saveXmlToFolderButton.TabStop = true;
            this.saveXmlToFolderButton.Text = "To Specific Folder";
            this.saveXmlToFolderButton.UseVisualStyleBackColor = true;
            this.saveXmlToFolderButton.CheckedChanged += new EventHandler(this.OnSaveXmlToFolderButtonCheckedChanged);
            // 
            // saveXmlWithBglButton
            // 
            this.saveXmlWithBglButton.AutoSize = true;
            this.saveXmlWithBglButton.ImeMode = ImeMode.NoControl;
            this.saveXmlWithBglButton.Location = new System.Drawing.Point(248, 21);
            this.saveXmlWithBglButton.Name = "saveXmlWithBglButton";
            this.saveXmlWithBglButton.Size = new System.Drawing.Size(107, 21);
            this.saveXmlWithBglButton.TabIndex = 2;
            this.saveXmlWithBglButton.TabStop = true;
            this.saveXmlWithBglButton.Text = "With Bgl File";
            this.saveXmlWithBglButton.UseVisualStyleBackColor = true;
            this.saveXmlWithBglButton.CheckedChanged += new EventHandler(this.OnSaveXmlWithBglButtonCheckedChanged);
            // 
            // saveXmlWithProjectButton
            // 
            this.saveXmlWithProjectButton.AutoSize = true;
            this.saveXmlWithProjectButton.ImeMode = ImeMode.NoControl;
            this.saveXmlWithProjectButton.Location = new System.Drawing.Point(114, 21);
            this.saveXmlWithProjectButton.Name = "saveXmlWithProjectButton";
            this.saveXmlWithProjectButton.Size = new System.Drawing.Size(131, 21);
            this.saveXmlWithProjectButton.TabIndex = 1;
            this.saveXmlWithProjectButton.TabStop = true;
            this.saveXmlWithProjectButton.Text = "With Project File";
            this.saveXmlWithProjectButton.UseVisualStyleBackColor = true;
            this.saveXmlWithProjectButton.CheckedChanged += new EventHandler(this.OnSaveXmlWithProjectButtonCheckedChanged);
            // 
            // setDefaultXmlSaveFolder
            // 
            this.setDefaultXmlSaveFolder.ImeMode = ImeMode.NoControl;
            this.setDefaultXmlSaveFolder.Location = new System.Drawing.Point(308, 48);
            this.setDefaultXmlSaveFolder.Margin = new Padding(4);
            this.setDefaultXmlSaveFolder.Name = "setDefaultXmlSaveFolder";
            this.setDefaultXmlSaveFolder.Size = new System.Drawing.Size(38, 29);
            this.setDefaultXmlSaveFolder.TabIndex = 76;
            this.setDefaultXmlSaveFolder.Text = "...";
            this.setDefaultXmlSaveFolder.UseVisualStyleBackColor = true;
            this.setDefaultXmlSaveFolder.Click += new EventHandler(this.OnSetDefaultXmlSaveFolderClick);
            // 
            // customSaveXmlFolder
            // 
            this.customSaveXmlFolder.BackColor = System.Drawing.SystemColors.Info;
            this.customSaveXmlFolder.Location = new System.Drawing.Point(6, 80);
            this.customSaveXmlFolder.Margin = new Padding(4);
            this.customSaveXmlFolder.Name = "customSaveXmlFolder";
            this.customSaveXmlFolder.ReadOnly = true;
            this.customSaveXmlFolder.Size = new System.Drawing.Size(446, 22);
            this.customSaveXmlFolder.TabIndex = 77;
            this.customSaveXmlFolder.MouseHover += new EventHandler(this.OnCustomSaveXmlFolderMouseHover);
            // 
            // saveXmlNoButton
            // 
            this.saveXmlNoButton.AutoSize = true;
            this.saveXmlNoButton.ImeMode = ImeMode.NoControl;
            this.saveXmlNoButton.Location = new System.Drawing.Point(17, 21);
            this.saveXmlNoButton.Name = "saveXmlNoButton";
            this.saveXmlNoButton.Size = new System.Drawing.Size(98, 21);
            this.saveXmlNoButton.TabIndex = 0;
            this.saveXmlNoButton.TabStop = true;
            this.saveXmlNoButton.Text = "Don't Save";
            this.saveXmlNoButton.UseVisualStyleBackColor = true;
            this.saveXmlNoButton.CheckedChanged += new EventHandler(this.OnSaveXmlNoButtonCheckedChanged);
            // 
            // setDefaultCompileFolder
            // 
            this.setDefaultCompileFolder.ImeMode = ImeMode.NoControl;
            this.setDefaultCompileFolder.Location = new System.Drawing.Point(293, 44);
            this.setDefaultCompileFolder.Margin = new Padding(4);
            this.setDefaultCompileFolder.Name = "setDefaultCompileFolder";
            this.setDefaultCompileFolder.Size = new System.Drawing.Size(37, 29);
            this.setDefaultCompileFolder.TabIndex = 74;
            this.setDefaultCompileFolder.Text = "...";
            this.setDefaultCompileFolder.UseVisualStyleBackColor = true;
            this.setDefaultCompileFolder.Click += new EventHandler(this.OnSetDefaultCompileFolderClick);
            // 
            // customCompileFolder
            // 
            this.customCompileFolder.BackColor = System.Drawing.SystemColors.Info;
            this.customCompileFolder.Location = new System.Drawing.Point(7, 80);
            this.customCompileFolder.Margin = new Padding(4);
            this.customCompileFolder.Name = "customCompileFolder";
            this.customCompileFolder.ReadOnly = true;
            this.customCompileFolder.Size = new System.Drawing.Size(446, 22);
            this.customCompileFolder.TabIndex = 75;
            this.customCompileFolder.MouseHover += new EventHandler(this.OnCustomCompileFolderMouseHover);
            // 
            // groupBox
            // 
            this.groupBox.Controls.Add(this.compileToCustomFolderButton);
            this.groupBox.Controls.Add(this.compileToAddonSceneryButton);
            this.groupBox.Controls.Add(this.setDefaultCompileFolder);
            this.groupBox.Controls.Add(this.compileWithProjectFileButton);
            this.groupBox.Controls.Add(this.customCompileFolder);
            this.groupBox.Location = new System.Drawing.Point(17, 23);
            this.groupBox.Name = "groupBox";
            this.groupBox.Size = new System.Drawing.Size(465, 114);
            this.groupBox.TabIndex = 79;
            this.groupBox.TabStop = false;
            this.groupBox.Text = "Compile";
            // 
            // compileToCustomFolderButton
            // 
            this.compileToCustomFolderButton.AutoSize = true;
            this.compileToCustomFolderButton.ImeMode = ImeMode.NoControl;
            this.compileToCustomFolderButton.Location = new System.Drawing.Point(143, 48);
            this.compileToCustomFolderButton.Name = "compileToCustomFolderButton";
            this.compileToCustomFolderButton.Size = new System.Drawing.Size(143, 21);
            this.compileToCustomFolderButton.TabIndex = 4;
            this.compileToCustomFolderButton.TabStop = true;
            this.compileToCustomFolderButton.Text = "To Specific Folder";
            this.compileToCustomFolderButton.UseVisualStyleBackColor = true;
            this.compileToCustomFolderButton.CheckedChanged += new EventHandler(this.OnCompileToCustomFolderButtonCheckedChanged);
            // 
            // compileToAddonSceneryButton
            // 
            this.compileToAddonSceneryButton.AutoSize = true;
            this.compileToAddonSceneryButton.ImeMode = ImeMode.NoControl;
            this.compileToAddonSceneryButton.Location = new System.Drawing.Point(143, 21);
            this.compileToAddonSceneryButton.Name = "compileToAddonSceneryButton";
            this.compileToAddonSceneryButton.Size = new System.Drawing.Size(147, 21);
            this.compileToAddonSceneryButton.TabIndex = 1;
            this.compileToAddonSceneryButton.TabStop = true;
            this.compileToAddonSceneryButton.Text = "To Addon Scenery";
            this.compileToAddonSceneryButton.UseVisualStyleBackColor = true;
            this.compileToAddonSceneryButton.CheckedChanged += new EventHandler(this.OnCompileToAddonSceneryButtonCheckedChanged);
            // 
            // compileWithProjectFileButton
            // 
            this.compileWithProjectFileButton.AutoSize = true;
            this.compileWithProjectFileButton.ImeMode = ImeMode.NoControl;
            this.compileWithProjectFileButton.Location = new System.Drawing.Point(6, 21);
            this.compileWithProjectFileButton.Name = "compileWithProjectFileButton";
            this.compileWithProjectFileButton.Size = new System.Drawing.Size(131, 21);
            this.compileWithProjectFileButton.TabIndex = 0;
            this.compileWithProjectFileButton.TabStop = true;
            this.compileWithProjectFileButton.Text = "With Project File";
            this.compileWithProjectFileButton.UseVisualStyleBackColor = true;
            this.compileWithProjectFileButton.CheckedChanged += new EventHandler(this.OnCompileWithProjectFileButtonCheckedChanged);
            // 
            // compileAirportAndScenery
            // 
            this.compileAirportAndScenery.AutoSize = true;
            this.compileAirportAndScenery.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.compileAirportAndScenery.Location = new System.Drawing.Point(21, 23);
            this.compileAirportAndScenery.Name = "compileAirportAndScenery";
            this.compileAirportAndScenery.Size = new System.Drawing.Size(210, 21);
            this.compileAirportAndScenery.TabIndex = 83;
            this.compileAirportAndScenery.Text = "Compile Airport and Scenery";
            this.compileAirportAndScenery.UseVisualStyleBackColor = true;
            this.compileAirportAndScenery.CheckedChanged += new EventHandler(this.OnConditionalCompileOptionCheckedChanged);
            // 
            // compileTerrain
            // 
            this.compileTerrain.AutoSize = true;
            this.compileTerrain.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.compileTerrain.Location = new System.Drawing.Point(270, 50);
            this.compileTerrain.Name = "compileTerrain";
            this.compileTerrain.Size = new System.Drawing.Size(182, 21);
            this.compileTerrain.TabIndex = 84;
            this.compileTerrain.Text = "Compile Terrain Objects";
            this.compileTerrain.UseVisualStyleBackColor = true;
            this.compileTerrain.CheckedChanged += new EventHandler(this.OnConditionalCompileOptionCheckedChanged);
            // 
            // conditionalCompileGroup
            // 
            this.conditionalCompileGroup.Controls.Add(this.compilePreLoad);
            this.conditionalCompileGroup.Controls.Add(this.compileCustomGP);
            this.conditionalCompileGroup.Controls.Add(this.compileAirportAndScenery);
            this.conditionalCompileGroup.Controls.Add(this.compileTerrain);
            this.conditionalCompileGroup.Location = new System.Drawing.Point(18, 351);
            this.conditionalCompileGroup.Name = "conditionalCompileGroup";
            this.conditionalCompileGroup.Size = new System.Drawing.Size(465, 86);
            this.conditionalCompileGroup.TabIndex = 85;
            this.conditionalCompileGroup.TabStop = false;
            this.conditionalCompileGroup.Text = "Conditional Compile";
            // 
            // compilePreLoad
            // 
            this.compilePreLoad.AutoSize = true;
            this.compilePreLoad.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.compilePreLoad.Location = new System.Drawing.Point(65, 50);
            this.compilePreLoad.Name = "compilePreLoad";
            this.compilePreLoad.Size = new System.Drawing.Size(166, 21);
            this.compilePreLoad.TabIndex = 86;
            this.compilePreLoad.Text = "Compile Pre Load Bgl";
            this.compilePreLoad.UseVisualStyleBackColor = true;
            this.compilePreLoad.CheckedChanged += new EventHandler(this.OnConditionalCompileOptionCheckedChanged);
            // 
            // compileCustomGP
            // 
            this.compileCustomGP.AutoSize = true;
            this.compileCustomGP.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.compileCustomGP.Location = new System.Drawing.Point(245, 23);
            this.compileCustomGP.Name = "compileCustomGP";
            this.compileCustomGP.Size = new System.Drawing.Size(207, 21);
            this.compileCustomGP.TabIndex = 85;
            this.compileCustomGP.Text = "Compile Custom GP Objects";
            this.compileCustomGP.UseVisualStyleBackColor = true;
            this.compileCustomGP.CheckedChanged += new EventHandler(this.OnConditionalCompileOptionCheckedChanged);
            // 
            // compileUnknownLibObj
            // 
            this.compileUnknownLibObj.AutoSize = true;
            this.compileUnknownLibObj.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.compileUnknownLibObj.ImeMode = ImeMode.NoControl;
            this.compileUnknownLibObj.Location = new System.Drawing.Point(35, 314);
            this.compileUnknownLibObj.Name = "compileUnknownLibObj";
            this.compileUnknownLibObj.Size = new System.Drawing.Size(242, 21);
            this.compileUnknownLibObj.TabIndex = 87;
            this.compileUnknownLibObj.Text = "Compile Unknown Library Objects";
            this.compileUnknownLibObj.UseVisualStyleBackColor = true;
            this.compileUnknownLibObj.CheckedChanged += new EventHandler(this.OnCompileUnknownLibObjCheckedChanged);
            // 
            // keepCvxFile
            // 
            this.keepCvxFile.AutoSize = true;
            this.keepCvxFile.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.keepCvxFile.ImeMode = ImeMode.NoControl;
            this.keepCvxFile.Location = new System.Drawing.Point(290, 314);
            this.keepCvxFile.Name = "keepCvxFile";
            this.keepCvxFile.Size = new System.Drawing.Size(180, 21);
            this.keepCvxFile.TabIndex = 86;
            this.keepCvxFile.Text = "Keep Terrain (CVX) File";
            this.keepCvxFile.UseVisualStyleBackColor = true;
            this.keepCvxFile.CheckedChanged += new EventHandler(this.OnKeepCvxFileCheckedChanged);
            // 
            // ProjectPropertiesAdvancedCompileOptions
            // 
            this.AcceptButton = this.save;
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this.save;
            this.ClientSize = new System.Drawing.Size(501, 504);
            this.ControlBox = false;
            this.Controls.Add(this.compileUnknownLibObj);
            this.Controls.Add(this.keepCvxFile);
            this.Controls.Add(this.conditionalCompileGroup);
            this.Controls.Add(this.saveAmlGroupBox);
            this.Controls.Add(this.groupBox);
            this.Controls.Add(this.helpButton);
            this.Controls.Add(this.splitCompile);
            this.Controls.Add(this.save);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ProjectPropertiesAdvancedCompileOptions";
            this.StartPosition = FormStartPosition.Manual;
            this.saveAmlGroupBox.ResumeLayout(false);
            this.saveAmlGroupBox.PerformLayout();
            this.groupBox.ResumeLayout(false);
            this.groupBox.PerformLayout();
            this.conditionalCompileGroup.ResumeLayout(false);
            this.conditionalCompileGroup.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
