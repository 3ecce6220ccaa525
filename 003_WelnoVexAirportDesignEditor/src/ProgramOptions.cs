/*
 * Shows a tabbed options dialog that copies stored settings into its controls when it is built,
 * and writes them back to G.Settings, G.DefaultProjectSettings, SYRITIAEnvironment.GlobalSettings
 * and several static flags when Save is clicked. Loading and saving are split into matching
 * per-tab methods that use the same section and key names, so a key changed in a Load method must
 * be changed in its Save partner. The radio-button handlers are attached in InitializeComponent,
 * before LoadSettings runs, so checking buttons while loading already recomputes the derived
 * folders. Cancel closes without writing, although the Addon Scenery check can change the default
 * compile location while the dialog loads.
 */
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery;
using SceneryObject = WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor
{
  /// <summary>
  /// This options dialog fills every tab from G.Settings, G.DefaultProjectSettings and
  /// SYRITIAEnvironment.GlobalSettings when it is constructed, and writes them back on Save. The
  /// current folder fields hold the folders as the selected modes resolve them. The custom fields
  /// hold the user's own picks, and only those are saved.
  /// </summary>
  public class ProgramOptions : Form
  {
    /// <summary>
    /// Used only by ColorSceneryCfg, which sets the scenery path box's tooltip to either a warning
    /// or the full path.
    /// </summary>
    private ToolTip toolTip = new ToolTip();

    /// <summary>
    /// The compile and XML "current" values are derived from the project and custom folders by the
    /// radio handlers. Only the project and custom values are written on Save.
    /// </summary>
    private string currentCompileFolder;
    private string currentCustomCompileFolder;
    private string currentXmlFolder;
    private string currentCustomXmlFolder;
    private string currentProjectFolder;

    private System.ComponentModel.IContainer components = null;
    private Button saveButton;
    private Button cancelButton;
    private FlatTabControl.FlatTabControl flatTabControl1;
    private TabPage generalTab;
    private TabPage foldersTab;
    private TabPage unitsTab;
    private ImageList tabImages;
    private TextBox fsxBglCompPath;
    private Button getFsxBglCompPath;
    private Label label1;
    private TextBox fsPath;
    private Button setFsFolder;
    private Label label2;
    private Label label4;
    private ComboBox dimensionSetting;
    private Label label3;
    private Label label5;
    private Label label6;
    private ComboBox coordSetting;
    private ComboBox altitudeSetting;
    private ComboBox distanceSetting;
    private TabPage parkingTab;
    private NumericUpDown radiusVehicle;
    private Label label14;
    private NumericUpDown radiusRampMilCombat;
    private Label label15;
    private NumericUpDown radiusRampMilCargo;
    private Label label16;
    private NumericUpDown radiusRampGASmall;
    private Label label17;
    private NumericUpDown radiusRampGAMedium;
    private Label label18;
    private NumericUpDown radiusRampGALarge;
    private Label label19;
    private NumericUpDown radiusRampGA;
    private Label label20;
    private NumericUpDown radiusRampCargo;
    private Label label13;
    private NumericUpDown radiusGateSmall;
    private Label label12;
    private NumericUpDown radiusGateMedium;
    private Label label11;
    private NumericUpDown radiusGateHeavy;
    private Label label10;
    private NumericUpDown radiusFuel;
    private Label label9;
    private NumericUpDown radiusDockGA;
    private Label label8;
    private NumericUpDown radiusNone;
    private Label label7;
    private TextBox designerComment;
    private Label label22;
    private TextBox designerInitials;
    private Label label21;
    private GroupBox groupBox1;
    private TabPage imagesTab;
    private GroupBox groupBox2;
    private RadioButton bmpFormat;
    private RadioButton wmfFormat;
    private RadioButton pngFormat;
    private RadioButton jpgFormat;
    private RadioButton gifFormat;
    private GroupBox groupBox3;
    private CheckBox useAirportName;
    private CheckBox useAirportId;
    private Label label23;
    private TextBox freeName;
    private CheckBox addIndex;
    private Label label24;
    private NumericUpDown indexFrom;
    private Label parkingDefaultUnits;
    private Label label26;
    private Label label25;
    private NumericUpDown messageTimer;
    private Label label27;
    private Label label28;
    private NumericUpDown autosaveInterval;
    private CheckBox noEditOnLock;
    private Label label29;
    private ComboBox parkingRadiusSetting;
    private CheckBox autoSurface;
    private GroupBox logLevelGroup;
    private RadioButton logLevelFull;
    private RadioButton logLevelDebug;
    private RadioButton logLevelInfo;
    private Button findPaths;
    private TextBox fsxShp2VecPath;
    private Button getFsxShp2VecPath;
    private Label label31;
    private CheckBox ignoreLayerConstraints;
    private CheckBox autoUpdateCheck;
    private GroupBox groupBox4;
    private CheckBox checkFSUIPCVersion;
    private CheckBox loadLastProject;
    private Button sendLogButton;
    private CheckBox backgroundImageSelectionMethod;
    private TabPage projectTab;
    private CheckBox splitCompile;
    private Button setDefaultCompileFolder;
    private TextBox defaultCompileFolder;
    private Label label30;
    private Button setDefaultSaveProjectFolder;
    private TextBox defaultSaveProjectFolder;
    private Button setDefaultXmlSaveFolder;
    private TextBox defaultSaveXmlFolder;
    private GroupBox saveAmlGroupBox;
    private RadioButton saveXmlToFolderButton;
    private RadioButton saveXmlWithBglButton;
    private RadioButton saveXmlWithProjectButton;
    private RadioButton saveXmlNoButton;
    private GroupBox groupBox;
    private RadioButton compileToCustomFolderButton;
    private RadioButton compileToAddonSceneryButton;
    private RadioButton compileWithProjectFileButton;
    private NumericUpDown minDragStartDistance;
    private Label lbl;
    private CheckBox newLinkInheritanceMethod;
    private Label lbl32;
    private GroupBox groupBox5;
    private TextBox sceneryCfgPath;
    private Button setSceneryCfgFolder;
    private Label label32;
    private CheckBox drawDetailedFootprints;
    private TabPage updaterTab;
    private CheckBox useUpdateReminder;
    private NumericUpDown updateReminderFrequency;
    private Label label34;
    private Label label33;

    /// <summary>
    /// InitializeComponent must run first so that every control exists and its handlers are
    /// attached before LoadSettings fills them.
    /// </summary>
    public ProgramOptions()
    {
      InitializeComponent();
      LoadSettings();
    }

    /// <summary>
    /// Folder options load before project options, so fsPath already holds the stored main folder
    /// when CheckThatAddonSceneryPathExists tests for the Addon Scenery subfolder.
    /// </summary>
    private void LoadSettings()
    {
      LoadGeneralOptions();
      LoadFolderOptions();
      LoadUnitsOptions();
      LoadParkingSpecsOptions();
      LoadImageOptions();
      LoadProjectOptions();
      LoadReminderOptions();
    }

    /// <summary>
    /// Example: with fsPath "C:\Sim\" it tests "C:\Sim\Addon Scenery\scenery". If that folder is
    /// missing, the Addon Scenery radio is disabled and the selection moves to the project-file
    /// option.
    /// </summary>
    private void CheckThatAddonSceneryPathExists()
    {
      bool addonExists = System.IO.Directory.Exists(System.IO.Path.Combine(fsPath.Text, @"Addon Scenery\scenery"));
      compileToAddonSceneryButton.Enabled = addonExists;
      if (!addonExists)
      {
        // This writes the shared default project settings at once rather than on Save, so the
        // change stays even if the dialog is cancelled.
        G.DefaultProjectSettings.CompileLocation = CompileLocation.WithProjectFile;
        if (compileToAddonSceneryButton.Checked)
          compileWithProjectFileButton.Checked = true;
      }
    }

    /// <summary>
    /// Copies the five folder values, then sets the radio buttons. Each Checked assignment raises
    /// the handler attached in InitializeComponent, so the current XML and compile folders end up
    /// recomputed from the loaded values.
    /// </summary>
    private void LoadProjectOptions()
    {
      currentProjectFolder = G.DefaultProjectSettings.ProjectFolder;
      currentCompileFolder = G.DefaultProjectSettings.CompileFolder;
      currentCustomCompileFolder = G.DefaultProjectSettings.CustomCompileFolder;
      currentXmlFolder = G.DefaultProjectSettings.XmlFolder;
      currentCustomXmlFolder = G.DefaultProjectSettings.CustomXmlFolder;

      // Runs before the CompileLocation switch below, so a missing Addon Scenery folder has
      // already turned the stored location into WithProjectFile when it is read.
      CheckThatAddonSceneryPathExists();
      GenerateFolderText();

      splitCompile.Checked = G.DefaultProjectSettings.SplitCompile;

      // The XML radios are set before the compile radios. Example: with WithBglFile and
      // ToCustomFolder stored, the XML handler first copies the stored compile folder, then the
      // compile handler sets the custom folder and UpdateXmlFolderFromCompileFolder copies it into
      // the XML folder.
      SaveXml xmlValue = G.DefaultProjectSettings.SaveXmlAfterCompile;

      switch (xmlValue)
      {
        case SaveXml.No:
          saveXmlNoButton.Checked = true;
          SetXmlDefaultFolderEnabledState(false);
          break;

        case SaveXml.WithProjectFile:
          saveXmlWithProjectButton.Checked = true;
          SetXmlDefaultFolderEnabledState(false);
          break;

        case SaveXml.WithBglFile:
          saveXmlWithBglButton.Checked = true;
          SetXmlDefaultFolderEnabledState(false);
          break;

        case SaveXml.ToCustomFolder:
          saveXmlToFolderButton.Checked = true;
          SetXmlDefaultFolderEnabledState(true);
          break;
      }

      // The designer checks none of these radios, so a value matching no case leaves the group
      // empty, and SaveProjectOptions then falls back to ToCustomFolder.
      CompileLocation compileValue = G.DefaultProjectSettings.CompileLocation;

      switch (compileValue)
      {
        case CompileLocation.WithProjectFile:
          compileWithProjectFileButton.Checked = true;
          SetCompileToFolderEnabledState(false);
          break;

        case CompileLocation.AddonSceneryFolder:
          compileToAddonSceneryButton.Checked = true;
          SetCompileToFolderEnabledState(false);
          break;

        case CompileLocation.ToCustomFolder:
          compileToCustomFolderButton.Checked = true;
          SetCompileToFolderEnabledState(true);
          break;
      }
    }

    /// <summary>
    /// Refreshes the three read-only folder boxes from the fields. It must be called after any
    /// current-folder field changes, because nothing else updates the boxes.
    /// </summary>
    private void GenerateFolderText()
    {
      defaultSaveProjectFolder.Text = currentProjectFolder;

      defaultCompileFolder.Text = currentCompileFolder;
      defaultSaveXmlFolder.Text = currentXmlFolder;
    }

    /// <summary>
    /// The folder-pick button is enabled only for the custom-folder mode. The text refresh is here
    /// because every caller has just changed a folder field.
    /// </summary>
    private void SetCompileToFolderEnabledState(bool enabled)
    {
      setDefaultCompileFolder.Enabled = enabled;
      GenerateFolderText();
    }

    /// <summary>
    /// Same pattern as the compile helper: only the custom XML mode can pick a folder, and the
    /// boxes are refreshed to show the newly derived XML folder.
    /// </summary>
    private void SetXmlDefaultFolderEnabledState(bool enabled)
    {
      setDefaultXmlSaveFolder.Enabled = enabled;
      GenerateFolderText();
    }

    /// <summary>
    /// Reads the IMAGES section. A stored format other than the five listed names leaves bmpFormat
    /// checked, because the designer checks it by default.
    /// </summary>
    private void LoadImageOptions()
    {
      string format = G.Settings.GetValue("IMAGES", "ImageFormat", "Bmp");
      switch (format)
      {
        case "Bmp":
          bmpFormat.Checked = true;
          break;

        case "Gif":
          gifFormat.Checked = true;
          break;

        case "Jpg":
          jpgFormat.Checked = true;
          break;

        case "Png":
          pngFormat.Checked = true;
          break;

        case "Wmf":
          wmfFormat.Checked = true;
          break;
      }

      useAirportId.Checked = G.Settings.GetValue("IMAGES", "UseAirportID", true);
      useAirportName.Checked = G.Settings.GetValue("IMAGES", "UseAirportName", false);
      freeName.Text = G.Settings.GetValue("IMAGES", "UserName", string.Empty);
      addIndex.Checked = G.Settings.GetValue("IMAGES", "UseIndex", true);
      // NumericUpDown.Value throws ArgumentOutOfRangeException if the stored index lies outside
      // the control's Minimum and Maximum from the resources. Unlike the parking and timer values,
      // this one is not passed through U.InRangeValue.
      indexFrom.Value = G.Settings.GetValue("IMAGES", "IndexFrom", 0);

      // The free name box is usable only while the airport ID is not used.
      // UseAirportIdCheckedChanged keeps this in step afterwards.
      freeName.Enabled = !useAirportId.Checked;
    }

    /// <summary>
    /// Radii are read as doubles, with defaults in meters, and are cast to decimal for the
    /// NumericUpDown controls, whose designer Minimum is 2.5.
    /// </summary>
    private void LoadParkingSpecsOptions()
    {
      parkingDefaultUnits.Text = "NOTE: These are all set in METERS";

      U.InRangeValue(radiusDockGA, (decimal)G.Settings.GetValue("PARKING", "DOCK_GA", 20.0));
      U.InRangeValue(radiusGateHeavy, (decimal)G.Settings.GetValue("PARKING", "GATE_HEAVY", 36.0));
      U.InRangeValue(radiusGateMedium, (decimal)G.Settings.GetValue("PARKING", "GATE_MEDIUM", 23.0));
      U.InRangeValue(radiusGateSmall, (decimal)G.Settings.GetValue("PARKING", "GATE_SMALL", 18.0));
      U.InRangeValue(radiusNone, (decimal)G.Settings.GetValue("PARKING", "NONE", 15.0));
      U.InRangeValue(radiusRampCargo, (decimal)G.Settings.GetValue("PARKING", "RAMP_CARGO", 50.0));
      U.InRangeValue(radiusRampGA, (decimal)G.Settings.GetValue("PARKING", "RAMP_GA", 20.0));
      U.InRangeValue(radiusRampGALarge, (decimal)G.Settings.GetValue("PARKING", "RAMP_GA_LARGE", 18.0));
      U.InRangeValue(radiusRampGAMedium, (decimal)G.Settings.GetValue("PARKING", "RAMP_GA_MEDIUM", 14.0));
      U.InRangeValue(radiusRampGASmall, (decimal)G.Settings.GetValue("PARKING", "RAMP_GA_SMALL", 10.0));
      U.InRangeValue(radiusRampMilCargo, (decimal)G.Settings.GetValue("PARKING", "RAMP_MIL_CARGO", 44.0));
      U.InRangeValue(radiusRampMilCombat, (decimal)G.Settings.GetValue("PARKING", "RAMP_MIL_COMBAT", 26.0));

      // 08.04.09 - Check for FS2004 and disable Vehicle and Fuel and Labels
      switch (FSEnvironment.TargetVersion)
      {
        // FS9 neither loads nor shows the fuel and vehicle radii. SaveParkingSpecOptions also
        // skips them for FS9, so their stored values stay untouched.
        case FSVersion.FS9:
          radiusFuel.Visible = false;
          radiusVehicle.Visible = false;
          label9.Visible = false;
          label14.Visible = false;
          break;

        case FSVersion.FSX:
        case FSVersion.P32:
        case FSVersion.P33:
        case FSVersion.P34:
        case FSVersion.P35:
          // These two keys are read only for the versions listed here. They keep the designer
          // value of 2.5 otherwise.
          U.InRangeValue(radiusFuel, (decimal)G.Settings.GetValue("PARKING", "FUEL", 16.0));
          U.InRangeValue(radiusVehicle, (decimal)G.Settings.GetValue("PARKING", "VEHICLE", 5.0));

          radiusFuel.Visible = true;
          radiusVehicle.Visible = true;
          label9.Visible = true;
          label14.Visible = true;
          break;
      }
    }

    /// <summary>
    /// Rebuilds each unit combo from its enum, in the order of Enum.GetValues, which is ascending
    /// by underlying value.
    /// </summary>
    private void LoadUnitsOptions()
    {
      distanceSetting.Items.Clear();
      dimensionSetting.Items.Clear();
      altitudeSetting.Items.Clear();
      coordSetting.Items.Clear();

      Array arr = Enum.GetValues(typeof(DistanceUnits));
      // Only Meters is offered for distance, so the list has one item and index 0 always selects
      // it. SaveUnitsOptions writes Meters regardless.
      foreach (DistanceUnits u in arr)
      {
        if (u == DistanceUnits.Meters)
        {
          distanceSetting.Items.Add(u.ToString());
        }
      }

      arr = Enum.GetValues(typeof(DimensionUnits));
      foreach (DimensionUnits u in arr)
      {
        dimensionSetting.Items.Add(u.ToString());
      }

      arr = Enum.GetValues(typeof(AltitudeUnits));
      foreach (AltitudeUnits u in arr)
      {
        altitudeSetting.Items.Add(u.ToString());
      }

      arr = Enum.GetValues(typeof(CoordinateUnits));
      foreach (CoordinateUnits u in arr)
      {
        coordSetting.Items.Add(u.ToString());
      }

      arr = Enum.GetValues(typeof(ParkingUnits));
      foreach (ParkingUnits u in arr)
      {
        parkingRadiusSetting.Items.Add(u.ToString());
      }

      // Each unit's current value is used as a list index. This holds only when the enum values
      // run 0, 1, 2 in declaration order. Example: a Dimension value of 1 selects the second item.
      // An out-of-range index throws and is swallowed here, so any later combo in the block keeps
      // no selection.
      try
      {
        distanceSetting.SelectedIndex = 0;
        dimensionSetting.SelectedIndex = (int)DefinedUnits.Dimension;
        parkingRadiusSetting.SelectedIndex = (int)DefinedUnits.Parking;
        altitudeSetting.SelectedIndex = (int)DefinedUnits.Altitude;
        coordSetting.SelectedIndex = (int)DefinedUnits.Coordinates;
      }
      catch { }
    }

    /// <summary>
    /// Reads from SYRITIAEnvironment.GlobalSettings rather than G.Settings, so these two values are
    /// not switched when G.Settings is.
    /// </summary>
    private void LoadReminderOptions()
    {
      useUpdateReminder.Checked = SYRITIAEnvironment.GlobalSettings.GetValue("UPDATER", "UseReminder", true);
      // The designer range is 5 to 60 in steps of 5. A stored value outside that range makes the
      // Value assignment throw ArgumentOutOfRangeException.
      updateReminderFrequency.Value = SYRITIAEnvironment.GlobalSettings.GetValue("UPDATER", "Frequency", 10);
    }

    /// <summary>
    /// Each simulator version keeps its own tool-path keys, prefixed Fsx, P32 to P35.
    /// SaveFolderOptions writes back the same pair for the same version.
    /// </summary>
    private void LoadFolderOptions()
    {
      // The main folder falls back to FSEnvironment.VersionFolder when no FsPath key is stored.
      fsPath.Text = G.Settings.GetValue("PATHS", "FsPath", FSEnvironment.VersionFolder);
      // Taken from FSEnvironment rather than from the SceneryCfg key. SaveFolderOptions writes
      // both the key and this property, so the two agree after a save.
      sceneryCfgPath.Text = FSEnvironment.SceneryConfigPath;
      ColorSceneryCfg();

      // FS9 hides the tool-path group and never fills its boxes. For FS9, SaveFolderOptions writes
      // no tool paths either.
      switch (FSEnvironment.TargetVersion)
      {
        case FSVersion.FS9:
          groupBox4.Visible = false;
          break;

        case FSVersion.FSX:
          fsxShp2VecPath.Text = G.Settings.GetValue("PATHS", "FsxShp2VecPath", FSEnvironment.VersionFolder);
          fsxBglCompPath.Text = G.Settings.GetValue("PATHS", "FsxCompilerPath", FSEnvironment.VersionFolder);
          groupBox4.Visible = true;
          break;

        case FSVersion.P32:
          fsxShp2VecPath.Text = G.Settings.GetValue("PATHS", "P32Shp2VecPath", FSEnvironment.VersionFolder);
          fsxBglCompPath.Text = G.Settings.GetValue("PATHS", "P32CompilerPath", FSEnvironment.VersionFolder);
          groupBox4.Visible = true;
          break;

        case FSVersion.P33:
          fsxShp2VecPath.Text = G.Settings.GetValue("PATHS", "P33Shp2VecPath", FSEnvironment.VersionFolder);
          fsxBglCompPath.Text = G.Settings.GetValue("PATHS", "P33CompilerPath", FSEnvironment.VersionFolder);
          groupBox4.Visible = true;
          break;

        case FSVersion.P34:
          fsxShp2VecPath.Text = G.Settings.GetValue("PATHS", "P34Shp2VecPath", FSEnvironment.VersionFolder);
          fsxBglCompPath.Text = G.Settings.GetValue("PATHS", "P34CompilerPath", FSEnvironment.VersionFolder);
          groupBox4.Visible = true;
          break;

        case FSVersion.P35:
          fsxShp2VecPath.Text = G.Settings.GetValue("PATHS", "P35Shp2VecPath", FSEnvironment.VersionFolder);
          fsxBglCompPath.Text = G.Settings.GetValue("PATHS", "P35CompilerPath", FSEnvironment.VersionFolder);
          groupBox4.Visible = true;
          break;
      }
    }

    /// <summary>
    /// Marks the scenery path red, with a warning tooltip, when no scenery.cfg exists in that
    /// folder. Otherwise it shows black text and the full path as the tooltip.
    /// </summary>
    private void ColorSceneryCfg()
    {
      if (!System.IO.File.Exists(System.IO.Path.Combine(sceneryCfgPath.Text, "scenery.cfg")))
      {
        sceneryCfgPath.ForeColor = Color.Red;
        toolTip.SetToolTip(sceneryCfgPath, "scenery.cfg not found in this folder");
      }
      else
      {
        sceneryCfgPath.ForeColor = Color.Black;
        toolTip.SetToolTip(sceneryCfgPath, sceneryCfgPath.Text);
      }
    }

    /// <summary>
    /// Reads the GENERAL section. Options tied to the simulator version or to G.ProKeyActive are
    /// both hidden and forced off when their condition fails.
    /// </summary>
    private void LoadGeneralOptions()
    {
      designerInitials.Text = G.Settings.GetValue("GENERAL", "DesignerInitials", "SYRITIA");
      designerComment.Text = G.Settings.GetValue("GENERAL", "DesignerComment", string.Empty);
      U.InRangeValue(messageTimer, (decimal)G.Settings.GetValue("GENERAL", "MessageTimer", 2.0));
      U.InRangeValue(autosaveInterval, (decimal)G.Settings.GetValue("GENERAL", "AutosaveInterval", 5.0));
      noEditOnLock.Checked = G.Settings.GetValue("GENERAL", "noEditOnLock", true);
      // The default depends on the version, and FS9 then forces the box unchecked and hides it, so
      // Save writes false for FS9.
      autoSurface.Checked = G.Settings.GetValue("GENERAL", "AutoSurface", FSEnvironment.TargetVersion != FSVersion.FS9);
      autoSurface.Visible = FSEnvironment.TargetVersion != FSVersion.FS9;
      if (FSEnvironment.TargetVersion == FSVersion.FS9)
        autoSurface.Checked = false;

      // Visibility and value both require G.ProKeyActive. SaveGeneralOptions repeats the same AND,
      // so a stored true has no effect without it.
      ignoreLayerConstraints.Visible = G.ProKeyActive;
      ignoreLayerConstraints.Checked = G.ProKeyActive && G.Settings.GetValue("GENERAL", "IgnoreLayerConstraints", false);
      backgroundImageSelectionMethod.Checked = G.Settings.GetValue("GENERAL", "SelectImagesByEdge", false);
      autoUpdateCheck.Checked = G.Settings.GetValue("GENERAL", "AutoUpdateCheck", true);
      newLinkInheritanceMethod.Checked = G.Settings.GetValue("GENERAL", "NewLinkInheritFromLastDrawn", false);
 
      checkFSUIPCVersion.Checked = G.Settings.GetValue("GENERAL", "CheckFsuipcVersion", true);

      loadLastProject.Visible = G.ProKeyActive;
      // When the pro key is inactive the box stays hidden and unchecked, so Save writes false over
      // any stored true.
      loadLastProject.Checked = G.ProKeyActive && G.Settings.GetValue("GENERAL", "LoadLastProject", false);
      logLevelGroup.Enabled = true;

      // Like the other direct Value assignments, this throws if the stored number lies outside the
      // control's range from the resources.
      minDragStartDistance.Value = G.Settings.GetValue("VALUES", "MinDragStartDistance", 5);
      drawDetailedFootprints.Checked = G.Settings.GetValue("GENERAL", "DrawDetailedFootprints", true);

      // Log level strings are five characters, padded with an underscore. Any value other than
      // "DEBUG" or "FULL_", including "INFO_", selects Info.
      switch (G.LogLevel)
      {
        case "DEBUG":
          logLevelDebug.Checked = true;
          break;

        case "FULL_":
          logLevelFull.Checked = true;
          break;

        default:
          logLevelInfo.Checked = true;
          break;
      }
    }

    /// <summary>
    /// Writes every tab and then closes. The Cancel path only closes.
    /// </summary>
    private void SaveButtonClick(object sender, EventArgs e)
    {
      SaveSettings();
      Close();
    }

    /// <summary>
    /// Writes the sections in a fixed order and then calls U.GenerateParkingRadiusDictionary once
    /// all of them are written. Library objects are redrawn afterwards only when a scenery file is
    /// open.
    /// </summary>
    private void SaveSettings()
    {
      SaveGeneralOptions();
      SaveFolderOptions();
      SaveUnitsOptions();
      SaveParkingSpecOptions();
      SaveImageOptions();
      SaveProjectOptions();
      SaveReminderOptions();
      U.GenerateParkingRadiusDictionary();

      // With no open scenery file there is nothing to redraw. The Tag of each library-object item
      // must be an SYRITIALibraryObject, or the cast throws.
      if (FSGlobal.SceneryFile == null)
        return;

        foreach (SceneryObject.SceneryBase ob in FSGlobal.SceneryFile.Items)
      {
        if (ob.Type == WelnoVex.Flightsim.Enumerations.SceneryObjectType.LibraryObject)
        {
          SYRITIALibraryObject o = (SYRITIALibraryObject)ob.Tag;
          o.Draw(DrawType.Normal);
        }
      }
    }

    /// <summary>
    /// Stores only the project folder and the two custom folders. The current compile and XML
    /// folders are rebuilt from the radio states each time the dialog opens.
    /// </summary>
    private void SaveProjectOptions()
    {
      G.Settings.SetValue("PATHS", "SaveProjectFolderPath", currentProjectFolder);
      G.DefaultProjectSettings.ProjectFolder = currentProjectFolder;

      // Checks the radios in a fixed order. If none is checked, the result is No.
      SaveXml saveXml;
      if (saveXmlWithBglButton.Checked)
        saveXml = SaveXml.WithBglFile;
      else if (saveXmlWithProjectButton.Checked)
        saveXml = SaveXml.WithProjectFile;
      else if (saveXmlToFolderButton.Checked)
        saveXml = SaveXml.ToCustomFolder;
      else
        saveXml = SaveXml.No;

      // If neither of the first two radios is checked, including when the group was left empty on
      // load, the location becomes ToCustomFolder.
      CompileLocation compileTo;
      if (compileToAddonSceneryButton.Checked)
        compileTo = CompileLocation.AddonSceneryFolder;
      else if (compileWithProjectFileButton.Checked)
        compileTo = CompileLocation.WithProjectFile;
      else
        compileTo = CompileLocation.ToCustomFolder;

      G.Settings.SetValue("GENERAL", "CompileTo", (int)compileTo);
      G.DefaultProjectSettings.CompileLocation = compileTo;

      // The custom folder is saved even when another mode is active, so the user's pick survives
      // switching modes and back.
      G.Settings.SetValue("PATHS", "CompileFolderPath", currentCustomCompileFolder);
      G.DefaultProjectSettings.CustomCompileFolder = currentCustomCompileFolder;

      G.Settings.SetValue("GENERAL", "SaveSourceXml", (int)saveXml);
      G.DefaultProjectSettings.SaveXmlAfterCompile = saveXml;

      G.Settings.SetValue("PATHS", "XmlFolderPath", currentCustomXmlFolder);
      G.DefaultProjectSettings.CustomXmlFolder = currentCustomXmlFolder;

      G.Settings.SetValue("GENERAL", "SplitCompile", splitCompile.Checked);
      G.DefaultProjectSettings.SplitCompile = splitCompile.Checked;
    }

    /// <summary>
    /// The format starts as Bmp, so if no radio is checked "Bmp" is written.
    /// </summary>
    private void SaveImageOptions()
    {
      string format = "Bmp";
      if (bmpFormat.Checked)
        format = "Bmp";
      else if (gifFormat.Checked)
        format = "Gif";
      else if (jpgFormat.Checked)
        format = "Jpg";
      else if (pngFormat.Checked)
        format = "Png";
      else if (wmfFormat.Checked)
        format = "Wmf";

      G.Settings.SetValue("IMAGES", "ImageFormat", format);
      G.Settings.SetValue("IMAGES", "UseAirportID", useAirportId.Checked);
      G.Settings.SetValue("IMAGES", "UseAirportName", useAirportName.Checked);
      G.Settings.SetValue("IMAGES", "UserName", freeName.Text);
      G.Settings.SetValue("IMAGES", "UseIndex", addIndex.Checked);
      G.Settings.SetValue("IMAGES", "IndexFrom", indexFrom.Value);

      G.Settings = new AMS.Profile.Ini(System.IO.Path.Combine(FSEnvironment.VersionFolder, "Settings.ini"));
    }

    /// <summary>
    /// Writes the spinner values as decimals under the same PARKING keys that
    /// LoadParkingSpecsOptions reads as doubles.
    /// </summary>
    private void SaveParkingSpecOptions()
    {
      G.Settings.SetValue("PARKING", "DOCK_GA", radiusDockGA.Value);
      G.Settings.SetValue("PARKING", "GATE_HEAVY", radiusGateHeavy.Value);
      G.Settings.SetValue("PARKING", "GATE_MEDIUM", radiusGateMedium.Value);
      G.Settings.SetValue("PARKING", "GATE_SMALL", radiusGateSmall.Value);
      G.Settings.SetValue("PARKING", "NONE", radiusNone.Value);
      G.Settings.SetValue("PARKING", "RAMP_CARGO", radiusRampCargo.Value);
      G.Settings.SetValue("PARKING", "RAMP_GA", radiusRampGA.Value);
      G.Settings.SetValue("PARKING", "RAMP_GA_LARGE", radiusRampGALarge.Value);
      G.Settings.SetValue("PARKING", "RAMP_GA_MEDIUM", radiusRampGAMedium.Value);
      G.Settings.SetValue("PARKING", "RAMP_GA_SMALL", radiusRampGASmall.Value);
      G.Settings.SetValue("PARKING", "RAMP_MIL_CARGO", radiusRampMilCargo.Value);
      G.Settings.SetValue("PARKING", "RAMP_MIL_COMBAT", radiusRampMilCombat.Value);

      // Mirrors the load side: FS9 keeps whatever FUEL and VEHICLE values are already stored.
      if (FSEnvironment.TargetVersion != FSVersion.FS9)
      {
        G.Settings.SetValue("PARKING", "FUEL", radiusFuel.Value);
        G.Settings.SetValue("PARKING", "VEHICLE", radiusVehicle.Value);
      }
    }

    /// <summary>
    /// Casts each combo's SelectedIndex back to its enum, the reverse of the index mapping in
    /// LoadUnitsOptions. A combo with no selection gives -1, and that is cast and stored as it is.
    /// </summary>
    private void SaveUnitsOptions()
    {
      DefinedUnits.Altitude = (AltitudeUnits)altitudeSetting.SelectedIndex;
      DefinedUnits.Coordinates = (CoordinateUnits)coordSetting.SelectedIndex;
      // Distance is fixed to Meters no matter what the combo shows, matching the single item
      // offered on load.
      DefinedUnits.Distance = DistanceUnits.Meters;
      DefinedUnits.Dimension = (DimensionUnits)dimensionSetting.SelectedIndex;
      DefinedUnits.Parking = (ParkingUnits)parkingRadiusSetting.SelectedIndex;

      G.Settings.SetValue("UNITS", "Altitude", (int)DefinedUnits.Altitude);
      G.Settings.SetValue("UNITS", "Distance", (int)DefinedUnits.Distance);
      G.Settings.SetValue("UNITS", "Dimension", (int)DefinedUnits.Dimension);
      G.Settings.SetValue("UNITS", "Parking", (int)DefinedUnits.Parking);
      G.Settings.SetValue("UNITS", "Coords", (int)DefinedUnits.Coordinates);
    }

    /// <summary>
    /// Writes the main folder and the scenery.cfg folder, then the tool paths under the key pair of
    /// the current target version.
    /// </summary>
    private void SaveFolderOptions()
    {
      G.Settings.SetValue("PATHS", "FsPath", fsPath.Text);
      G.Settings.SetValue("PATHS", "SceneryCfg", sceneryCfgPath.Text);
      // Updating FSEnvironment here makes the new scenery.cfg folder take effect at once, not only
      // after the settings are reread.
      FSEnvironment.SceneryConfigPath = sceneryCfgPath.Text;
      switch (FSEnvironment.TargetVersion)
      {
        case FSVersion.FS9:
          break;

        case FSVersion.FSX:
          G.Settings.SetValue("PATHS", "FsxCompilerPath", fsxBglCompPath.Text);
          G.Settings.SetValue("PATHS", "FsxShp2VecPath", fsxShp2VecPath.Text);
          break;

        case FSVersion.P32:
          G.Settings.SetValue("PATHS", "P32CompilerPath", fsxBglCompPath.Text);
          G.Settings.SetValue("PATHS", "P32Shp2VecPath", fsxShp2VecPath.Text);
          break;

        case FSVersion.P33:
          G.Settings.SetValue("PATHS", "P33CompilerPath", fsxBglCompPath.Text);
          G.Settings.SetValue("PATHS", "P33Shp2VecPath", fsxShp2VecPath.Text);
          break;

        case FSVersion.P34:
          G.Settings.SetValue("PATHS", "P34CompilerPath", fsxBglCompPath.Text);
          G.Settings.SetValue("PATHS", "P34Shp2VecPath", fsxShp2VecPath.Text);
          break;

        case FSVersion.P35:
          G.Settings.SetValue("PATHS", "P35CompilerPath", fsxBglCompPath.Text);
          G.Settings.SetValue("PATHS", "P35Shp2VecPath", fsxShp2VecPath.Text);
          break;
      }
    }

    /// <summary>
    /// Writes to SYRITIAEnvironment.GlobalSettings. Each save also stamps LastDateChecked with
    /// U.CurrentDateToInt(), whether or not the reminder values changed.
    /// </summary>
    private void SaveReminderOptions()
    {
      SYRITIAEnvironment.GlobalSettings.SetValue("UPDATER", "UseReminder", useUpdateReminder.Checked);
      SYRITIAEnvironment.GlobalSettings.SetValue("UPDATER", "Frequency", updateReminderFrequency.Value);
      SYRITIAEnvironment.GlobalSettings.SetValue("UPDATER", "LastDateChecked", U.CurrentDateToInt());
    }

    /// <summary>
    /// Besides writing keys, this updates several live static flags (NoEditOnLock,
    /// UseAfcadLinkInheritance, MinimumDragStartDistance, DrawDetailedFootprints,
    /// IgnoreLayerConstraints and the log level), so they apply without a restart.
    /// </summary>
    private void SaveGeneralOptions()
    {
      G.Settings.SetValue("GENERAL", "DesignerInitials", designerInitials.Text);
      G.Settings.SetValue("GENERAL", "DesignerComment", designerComment.Text);
      G.Settings.SetValue("GENERAL", "UseFloatingProperties", false);
      G.Settings.SetValue("GENERAL", "MessageTimer", messageTimer.Value);
      G.Settings.SetValue("GENERAL", "AutosaveInterval", autosaveInterval.Value);
      G.NoEditOnLock = noEditOnLock.Checked;
      G.Settings.SetValue("GENERAL", "noEditOnLock", noEditOnLock.Checked);
      G.Settings.SetValue("GENERAL", "AutoSurface", autoSurface.Checked);

      G.Settings.SetValue("GENERAL", "AutoUpdateCheck", autoUpdateCheck.Checked);
      G.Settings.SetValue("GENERAL", "CheckFsuipcVersion", checkFSUIPCVersion.Checked);
      G.Settings.SetValue("GENERAL", "LoadLastProject", loadLastProject.Checked);

      G.Settings.SetValue("GENERAL", "NewLinkInheritFromLastDrawn", newLinkInheritanceMethod.Checked);
      G.UseAfcadLinkInheritance = newLinkInheritanceMethod.Checked;
      // The spinner's decimal value is truncated to int, for example 5.7 becomes 5, and the stored
      // key is written from that int.
      G.MinimumDragStartDistance = (int)minDragStartDistance.Value;
      G.Settings.SetValue("VALUES", "MinDragStartDistance", G.MinimumDragStartDistance);

      G.Settings.SetValue("GENERAL", "DrawDetailedFootprints", drawDetailedFootprints.Checked);
      FSGlobal.DrawDetailedFootprints = drawDetailedFootprints.Checked;

      // Stored as the ANDed result, so without the pro key false is written even if the box was
      // checked.
      G.IgnoreLayerConstraints = G.ProKeyActive && ignoreLayerConstraints.Checked;
      G.Settings.SetValue("GENERAL", "IgnoreLayerConstraints", G.IgnoreLayerConstraints);
      G.Settings.SetValue("GENERAL", "SelectImagesByEdge", backgroundImageSelectionMethod.Checked);

      // The Tag of each background-image item must be an SYRITIAShapeBase, or the cast in Select
      // throws.
      if (FSEnvironment.SceneryFile != null)
      {
        foreach (SYRITIAShapeBase shape in FSEnvironment.SceneryFile.Items.Where(item => item.Type == WelnoVex.Flightsim.Enumerations.SceneryObjectType.Image).Select(item => (SYRITIAShapeBase)item.Tag))
        {
          shape.Draw(DrawType.Normal);
        }
      }

      // The radios are tested from most to least verbose. Both the stored string and the TracerX
      // binary file level are set, and anything not Full or Debug becomes Info.
      if (logLevelFull.Checked)
      {
        G.LogLevel = "FULL_";
        TracerX.Logger.Root.BinaryFileTraceLevel = TracerX.TraceLevel.Verbose;
      }
      else if (logLevelDebug.Checked)
      {
        G.LogLevel = "DEBUG";
        TracerX.Logger.Root.BinaryFileTraceLevel = TracerX.TraceLevel.Debug;
      }
      else
      {
        G.LogLevel = "INFO_";
        TracerX.Logger.Root.BinaryFileTraceLevel = TracerX.TraceLevel.Info;
      }
      G.Settings.SetValue("GENERAL", "LogLevel", G.LogLevel);
    }

    /// <summary>
    /// Closes without writing any settings.
    /// </summary>
    private void CancelButtonClick(object sender, EventArgs e)
    {
      Close();
    }

    /// <summary>
    /// Keeps the free name box disabled whenever the airport ID option is checked.
    /// </summary>
    private void UseAirportIdCheckedChanged(object sender, EventArgs e)
    {
      freeName.Enabled = !useAirportId.Checked;
    }

    private void CheckFsuipcVersionCheckedChanged(object sender, EventArgs e)
    {

    }

    private void OnSendLogButtonClick(object sender, EventArgs e)
    {
      using (SendLog dlg = new SendLog(false))
      {
        DialogHelper.ShowDialog(this, dlg);
      }
    }

    private void OnIgnoreLayerConstraintsCheckedChanged(object sender, EventArgs e)
    {

    }

    /// <summary>
    /// None of the XML handlers tests Checked, so each one also runs when its button is cleared.
    /// The button being checked sets the final value.
    /// </summary>
    private void OnSaveXmlNoButtonCheckedChanged(object sender, EventArgs e)
    {
      currentXmlFolder = string.Empty;
      SetXmlDefaultFolderEnabledState(false);
    }

    /// <summary>
    /// The XML folder follows the project folder. OnSetDefaultSaveProjectFolderClick keeps it in
    /// step if the project folder changes later.
    /// </summary>
    private void OnSaveXmlWithProjectButtonCheckedChanged(object sender, EventArgs e)
    {
      currentXmlFolder = currentProjectFolder;
      SetXmlDefaultFolderEnabledState(false);
    }

    /// <summary>
    /// Copies the current compile folder. The compile handlers and the folder pickers call
    /// UpdateXmlFolderFromCompileFolder to keep this copy current.
    /// </summary>
    private void OnSaveXmlWithBglButtonCheckedChanged(object sender, EventArgs e)
    {
      currentXmlFolder = currentCompileFolder;
      SetXmlDefaultFolderEnabledState(false);
    }

    /// <summary>
    /// Restores the user's own XML folder and enables its picker.
    /// </summary>
    private void OnSaveXmlToFolderButtonCheckedChanged(object sender, EventArgs e)
    {
      currentXmlFolder = currentCustomXmlFolder;
      SetXmlDefaultFolderEnabledState(true);
    }

    /// <summary>
    /// Each compile handler recomputes the compile folder and then passes it on to the XML folder
    /// when the XML mode is with-BGL.
    /// </summary>
    private void OnCompileWithProjectFileButtonCheckedChanged(object sender, EventArgs e)
    {
      currentCompileFolder = currentProjectFolder;
    UpdateXmlFolderFromCompileFolder();
      SetCompileToFolderEnabledState(false);
    }

    /// <summary>
    /// Uses Paths.FsPath rather than the fsPath box. Example: "C:\Sim\" gives "C:\Sim\Addon
    /// Scenery\scenery".
    /// </summary>
    private void OnCompileToAddonSceneryButtonCheckedChanged(object sender, EventArgs e)
    {
      currentCompileFolder = System.IO.Path.Combine(Paths.FsPath, @"Addon Scenery\scenery");
      UpdateXmlFolderFromCompileFolder();
      SetCompileToFolderEnabledState(false);
    }

    /// <summary>
    /// Restores the user's custom compile folder and enables its picker.
    /// </summary>
    private void OnCompileToCustomFolderButtonCheckedChanged(object sender, EventArgs e)
    {
      currentCompileFolder = currentCustomCompileFolder;
      UpdateXmlFolderFromCompileFolder();
      SetCompileToFolderEnabledState(true);
    }

    /// <summary>
    /// Fills the path boxes from the FSEnvironment registry-path properties for the current target
    /// version. FS9 fills only the main folder, because its tool paths are hidden.
    /// </summary>
    private void OnFindPathsClick(object sender, EventArgs e)
    {
      switch (FSEnvironment.TargetVersion)
      {
        case FSVersion.FS9:
          fsPath.Text = FSEnvironment.Fs9RegistryPath;
          break;

        case FSVersion.FSX:
          fsPath.Text = FSEnvironment.FsxRegistryPath;
          fsxBglCompPath.Text = FSEnvironment.FsxBglCompRegistryPath;
          fsxShp2VecPath.Text = FSEnvironment.FsxShp2VecRegistryPath;
          break;

        case FSVersion.P32:
          fsPath.Text = FSEnvironment.P32RegistryPath;
          fsxBglCompPath.Text = FSEnvironment.P32BglCompRegistryPath;
          fsxShp2VecPath.Text = FSEnvironment.P32Shp2VecRegistryPath;
          break;

        case FSVersion.P33:
          fsPath.Text = FSEnvironment.P33RegistryPath;
          fsxBglCompPath.Text = FSEnvironment.P33BglCompRegistryPath;
          fsxShp2VecPath.Text = FSEnvironment.P33Shp2VecRegistryPath;
          break;

        case FSVersion.P34:
          fsPath.Text = FSEnvironment.P34RegistryPath;
          fsxBglCompPath.Text = FSEnvironment.P34BglCompRegistryPath;
          fsxShp2VecPath.Text = FSEnvironment.P34Shp2VecRegistryPath;
          break;

        case FSVersion.P35:
          fsPath.Text = FSEnvironment.P35RegistryPath;
          fsxBglCompPath.Text = FSEnvironment.P35BglCompRegistryPath;
          fsxShp2VecPath.Text = FSEnvironment.P35Shp2VecRegistryPath;
          break;
      }

      // The main folder may have changed, so the Addon Scenery option is checked again and may be
      // disabled.
      CheckThatAddonSceneryPathExists();
    }

    /// <summary>
    /// Shared by the main folder and tool path pickers. A cancelled dialog leaves the box as it
    /// was.
    /// </summary>
    private void SetPath(TextBox target)
    {
      var args = DialogHelper.GetFolder("Select FS Main Folder", target.Text);
      Focus();
      if (args.Result == DialogResult.Cancel)
        return;

      target.Text = args.SelectedPath;
      // A trailing backslash is always added. Example: "D:\Sim" becomes "D:\Sim\", while "D:\Sim\"
      // stays as it is.
      if (!target.Text.EndsWith("\\"))
        target.Text += "\\";

      // Refreshes only the project-tab folder boxes. The box that was just picked was already set
      // above.
      GenerateFolderText();
    }

    protected void OnSetFsxBglCompClick(object sender, EventArgs e)
    {
      SetPath(fsxBglCompPath);
    }

    private void OnSetFsFolderClick(object sender, EventArgs e)
    {
      SetPath(fsPath);
      CheckThatAddonSceneryPathExists();
    }

    private void OnSetFsxShp2VecPathClick(object sender, EventArgs e)
    {
      SetPath(fsxShp2VecPath);
    }

    /// <summary>
    /// A new project folder is passed on to every mode that follows it. Example: with
    /// compile-with-project and XML-with-BGL, picking "D:\Proj" sets the compile folder and then,
    /// through UpdateXmlFolderFromCompileFolder, the XML folder to "D:\Proj".
    /// </summary>
    private void OnSetDefaultSaveProjectFolderClick(object sender, EventArgs e)
    {
      var args = DialogHelper.GetFolder("Select Default Project Save Folder", defaultSaveProjectFolder.Text);
      Focus();
      if (args.Result == DialogResult.Cancel)
        return;

      currentProjectFolder = args.SelectedPath;
      defaultSaveProjectFolder.Text = currentProjectFolder;

      // Each derived folder is updated only if its mode follows the project folder. Other modes
      // keep their values.
      if (compileWithProjectFileButton.Checked)
        currentCompileFolder = currentProjectFolder;

      if (saveXmlWithProjectButton.Checked)
        currentXmlFolder = currentProjectFolder;

      // Must come after the compile folder is updated above, so the with-BGL XML folder copies the
      // new value.
      UpdateXmlFolderFromCompileFolder();

      GenerateFolderText();
    }

    /// <summary>
    /// The picked folder becomes both the saved custom value and the value shown. The button is
    /// enabled only in custom-folder mode.
    /// </summary>
    private void OnSetDefaultCompileFolderClick(object sender, EventArgs e)
    {
      var args = DialogHelper.GetFolder("Select Default Compile Folder", defaultCompileFolder.Text);
      if (args.Result == DialogResult.Cancel)
        return;

      currentCustomCompileFolder = args.SelectedPath;
      currentCompileFolder = args.SelectedPath;
    UpdateXmlFolderFromCompileFolder();
      GenerateFolderText();
    }

    /// <summary>
    /// The picked folder becomes both the saved custom XML value and the value shown. The button is
    /// enabled only in custom XML mode.
    /// </summary>
    private void OnSetDefaultXmlSaveFolderClick(object sender, EventArgs e)
    {
      var args = DialogHelper.GetFolder("Select Default Xml Save Folder", defaultSaveXmlFolder.Text);
      if (args.Result == DialogResult.Cancel)
        return;

      currentCustomXmlFolder = args.SelectedPath;
      currentXmlFolder = args.SelectedPath;
      GenerateFolderText();
    }

    /// <summary>
    /// Keeps the with-BGL XML folder equal to the compile folder. It does nothing in the other XML
    /// modes.
    /// </summary>
    private void UpdateXmlFolderFromCompileFolder()
    {
      if (saveXmlWithBglButton.Checked)
        currentXmlFolder = currentCompileFolder;
    }

    private void OnDefaultFolderMouseHover(object sender, EventArgs e)
    {
      U.DisplayTextBoxToolTip(sender, e);
    }

    private void OnNewLinkInheritanceMethodCheckedChanged(object sender, EventArgs e)
    {

    }

    /// <summary>
    /// Only the folder is chosen. ColorSceneryCfg then marks the box red if scenery.cfg is missing
    /// there.
    /// </summary>
    private void OnSetSceneryCfgFolderClick(object sender, EventArgs e)
    {
      var args = DialogHelper.GetFolder("Select Scenery Config Path", sceneryCfgPath.Text);
      Focus();
      if (args.Result == DialogResult.Cancel)
        return;

      sceneryCfgPath.Text = args.SelectedPath;
      ColorSceneryCfg();
    }

    private void OnDrawDetailedFootprintsCheckedChanged(object sender, EventArgs e)
    {

    }

    /// <summary>
    /// Disposes the components container, which owns the tab ImageList, before the base form
    /// cleanup.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
        components.Dispose();
      base.Dispose(disposing);
    }

    /// <summary>
    /// Builds every control and applies resources, including sizes, text and some ranges. It also
    /// attaches the event handlers, which is why LoadSettings must run after it. The project-tab
    /// radio groups start with nothing checked, while logLevelInfo and bmpFormat start checked.
    /// </summary>
    private void InitializeComponent()
    {
      components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProgramOptions));
      saveButton = new Button();
      cancelButton = new Button();
      flatTabControl1 = new FlatTabControl.FlatTabControl();
      generalTab = new TabPage();
      drawDetailedFootprints = new CheckBox();
      lbl32 = new Label();
      newLinkInheritanceMethod = new CheckBox();
      minDragStartDistance = new NumericUpDown();
      lbl = new Label();
      backgroundImageSelectionMethod = new CheckBox();
      autoUpdateCheck = new CheckBox();
      sendLogButton = new Button();
      loadLastProject = new CheckBox();
      checkFSUIPCVersion = new CheckBox();
      ignoreLayerConstraints = new CheckBox();
      logLevelGroup = new GroupBox();
      logLevelFull = new RadioButton();
      logLevelDebug = new RadioButton();
      logLevelInfo = new RadioButton();
      autoSurface = new CheckBox();
      noEditOnLock = new CheckBox();
      label27 = new Label();
      label28 = new Label();
      autosaveInterval = new NumericUpDown();
      label26 = new Label();
      label25 = new Label();
      messageTimer = new NumericUpDown();
      groupBox1 = new GroupBox();
      designerComment = new TextBox();
      label21 = new Label();
      label22 = new Label();
      designerInitials = new TextBox();
      foldersTab = new TabPage();
      groupBox5 = new GroupBox();
      sceneryCfgPath = new TextBox();
      setSceneryCfgFolder = new Button();
      label32 = new Label();
      groupBox4 = new GroupBox();
      fsxBglCompPath = new TextBox();
      label1 = new Label();
      fsxShp2VecPath = new TextBox();
      getFsxBglCompPath = new Button();
      getFsxShp2VecPath = new Button();
      label31 = new Label();
      findPaths = new Button();
      fsPath = new TextBox();
      setFsFolder = new Button();
      label2 = new Label();
      unitsTab = new TabPage();
      label29 = new Label();
      parkingRadiusSetting = new ComboBox();
      label4 = new Label();
      dimensionSetting = new ComboBox();
      label3 = new Label();
      label5 = new Label();
      label6 = new Label();
      coordSetting = new ComboBox();
      altitudeSetting = new ComboBox();
      distanceSetting = new ComboBox();
      parkingTab = new TabPage();
      parkingDefaultUnits = new Label();
      radiusVehicle = new NumericUpDown();
      label14 = new Label();
      radiusRampMilCombat = new NumericUpDown();
      label15 = new Label();
      radiusRampMilCargo = new NumericUpDown();
      label16 = new Label();
      radiusRampGASmall = new NumericUpDown();
      label17 = new Label();
      radiusRampGAMedium = new NumericUpDown();
      label18 = new Label();
      radiusRampGALarge = new NumericUpDown();
      label19 = new Label();
      radiusRampGA = new NumericUpDown();
      label20 = new Label();
      radiusRampCargo = new NumericUpDown();
      label13 = new Label();
      radiusGateSmall = new NumericUpDown();
      label12 = new Label();
      radiusGateMedium = new NumericUpDown();
      label11 = new Label();
      radiusGateHeavy = new NumericUpDown();
      label10 = new Label();
      radiusFuel = new NumericUpDown();
      label9 = new Label();
      radiusDockGA = new NumericUpDown();
      label8 = new Label();
      radiusNone = new NumericUpDown();
      label7 = new Label();
      imagesTab = new TabPage();
      label24 = new Label();
      indexFrom = new NumericUpDown();
      addIndex = new CheckBox();
      label23 = new Label();
      freeName = new TextBox();
      groupBox2 = new GroupBox();
      wmfFormat = new RadioButton();
      pngFormat = new RadioButton();
      jpgFormat = new RadioButton();
      gifFormat = new RadioButton();
      bmpFormat = new RadioButton();
      groupBox3 = new GroupBox();
      useAirportName = new CheckBox();
      useAirportId = new CheckBox();
      projectTab = new TabPage();
      saveAmlGroupBox = new GroupBox();
      saveXmlToFolderButton = new RadioButton();
      setDefaultXmlSaveFolder = new Button();
      saveXmlWithBglButton = new RadioButton();
      saveXmlWithProjectButton = new RadioButton();
      saveXmlNoButton = new RadioButton();
      defaultSaveXmlFolder = new TextBox();
      defaultCompileFolder = new TextBox();
      label30 = new Label();
      setDefaultSaveProjectFolder = new Button();
      defaultSaveProjectFolder = new TextBox();
      splitCompile = new CheckBox();
      groupBox = new GroupBox();
      compileToCustomFolderButton = new RadioButton();
      compileToAddonSceneryButton = new RadioButton();
      compileWithProjectFileButton = new RadioButton();
      setDefaultCompileFolder = new Button();
      updaterTab = new TabPage();
      updateReminderFrequency = new NumericUpDown();
      useUpdateReminder = new CheckBox();
      tabImages = new ImageList(components);
      label33 = new Label();
      label34 = new Label();

      flatTabControl1.SuspendLayout();
      generalTab.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)minDragStartDistance).BeginInit();
      logLevelGroup.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)autosaveInterval).BeginInit();
      ((System.ComponentModel.ISupportInitialize)messageTimer).BeginInit();
      groupBox1.SuspendLayout();
      foldersTab.SuspendLayout();
      groupBox5.SuspendLayout();
      groupBox4.SuspendLayout();
      unitsTab.SuspendLayout();
      parkingTab.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)radiusVehicle).BeginInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampMilCombat).BeginInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampMilCargo).BeginInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampGASmall).BeginInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampGAMedium).BeginInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampGALarge).BeginInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampGA).BeginInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampCargo).BeginInit();
      ((System.ComponentModel.ISupportInitialize)radiusGateSmall).BeginInit();
      ((System.ComponentModel.ISupportInitialize)radiusGateMedium).BeginInit();
      ((System.ComponentModel.ISupportInitialize)radiusGateHeavy).BeginInit();
      ((System.ComponentModel.ISupportInitialize)radiusFuel).BeginInit();
      ((System.ComponentModel.ISupportInitialize)radiusDockGA).BeginInit();
      ((System.ComponentModel.ISupportInitialize)radiusNone).BeginInit();
      imagesTab.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)indexFrom).BeginInit();
      groupBox2.SuspendLayout();
      groupBox3.SuspendLayout();
      projectTab.SuspendLayout();
      saveAmlGroupBox.SuspendLayout();
      groupBox.SuspendLayout();
      updaterTab.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)updateReminderFrequency).BeginInit();
      SuspendLayout();

      // saveButton
      resources.ApplyResources(saveButton, "saveButton");
      saveButton.Name = "saveButton";
      saveButton.UseVisualStyleBackColor = true;
      saveButton.Click += SaveButtonClick;

      // cancelButton
      cancelButton.DialogResult = DialogResult.Cancel;
      resources.ApplyResources(cancelButton, "cancelButton");
      cancelButton.Name = "cancelButton";
      cancelButton.UseVisualStyleBackColor = true;
      cancelButton.Click += CancelButtonClick;

      // flatTabControl1
      flatTabControl1.Controls.Add(generalTab);
      flatTabControl1.Controls.Add(foldersTab);
      flatTabControl1.Controls.Add(unitsTab);
      flatTabControl1.Controls.Add(parkingTab);
      flatTabControl1.Controls.Add(imagesTab);
      flatTabControl1.Controls.Add(projectTab);
      flatTabControl1.Controls.Add(updaterTab);
      flatTabControl1.ImageList = tabImages;
      resources.ApplyResources(flatTabControl1, "flatTabControl1");
      flatTabControl1.myBackColor = SystemColors.Control;
      flatTabControl1.Name = "flatTabControl1";
      flatTabControl1.SelectedIndex = 0;

      // generalTab
      generalTab.BackColor = Color.FromArgb(255, 255, 192);
      generalTab.Controls.Add(drawDetailedFootprints);
      generalTab.Controls.Add(lbl32);
      generalTab.Controls.Add(newLinkInheritanceMethod);
      generalTab.Controls.Add(minDragStartDistance);
      generalTab.Controls.Add(lbl);
      generalTab.Controls.Add(backgroundImageSelectionMethod);
      generalTab.Controls.Add(autoUpdateCheck);
      generalTab.Controls.Add(sendLogButton);
      generalTab.Controls.Add(loadLastProject);
      generalTab.Controls.Add(checkFSUIPCVersion);
      generalTab.Controls.Add(ignoreLayerConstraints);
      generalTab.Controls.Add(logLevelGroup);
      generalTab.Controls.Add(autoSurface);
      generalTab.Controls.Add(noEditOnLock);
      generalTab.Controls.Add(label27);
      generalTab.Controls.Add(label28);
      generalTab.Controls.Add(autosaveInterval);
      generalTab.Controls.Add(label26);
      generalTab.Controls.Add(label25);
      generalTab.Controls.Add(messageTimer);
      generalTab.Controls.Add(groupBox1);
      resources.ApplyResources(generalTab, "generalTab");
      generalTab.Name = "generalTab";

      // drawDetailedFootprints
      resources.ApplyResources(drawDetailedFootprints, "drawDetailedFootprints");
      drawDetailedFootprints.Name = "drawDetailedFootprints";
      drawDetailedFootprints.UseVisualStyleBackColor = true;
      drawDetailedFootprints.CheckedChanged += OnDrawDetailedFootprintsCheckedChanged;

      // lbl32
      resources.ApplyResources(lbl32, "lbl32");
      lbl32.Name = "lbl32";

      // newLinkInheritanceMethod
      resources.ApplyResources(newLinkInheritanceMethod, "newLinkInheritanceMethod");
      newLinkInheritanceMethod.Name = "newLinkInheritanceMethod";
      newLinkInheritanceMethod.UseVisualStyleBackColor = true;
      newLinkInheritanceMethod.CheckedChanged += OnNewLinkInheritanceMethodCheckedChanged;

      // minDragStartDistance
      resources.ApplyResources(minDragStartDistance, "minDragStartDistance");
      minDragStartDistance.Name = "minDragStartDistance";
      minDragStartDistance.Value = 5M;

      // lbl
      resources.ApplyResources(lbl, "lbl");
      lbl.Name = "lbl";

      // backgroundImageSelectionMethod
      resources.ApplyResources(backgroundImageSelectionMethod, "backgroundImageSelectionMethod");
      backgroundImageSelectionMethod.Name = "backgroundImageSelectionMethod";
      backgroundImageSelectionMethod.UseVisualStyleBackColor = true;

      // autoUpdateCheck
      resources.ApplyResources(autoUpdateCheck, "autoUpdateCheck");
      autoUpdateCheck.Name = "autoUpdateCheck";
      autoUpdateCheck.UseVisualStyleBackColor = true;

      // sendLogButton
      resources.ApplyResources(sendLogButton, "sendLogButton");
      sendLogButton.Name = "sendLogButton";
      sendLogButton.UseVisualStyleBackColor = true;
      sendLogButton.Click += OnSendLogButtonClick;

      // loadLastProject
      resources.ApplyResources(loadLastProject, "loadLastProject");
      loadLastProject.Name = "loadLastProject";
      loadLastProject.UseVisualStyleBackColor = true;

      // checkFSUIPCVersion
      resources.ApplyResources(checkFSUIPCVersion, "checkFSUIPCVersion");
      checkFSUIPCVersion.Name = "checkFSUIPCVersion";
      checkFSUIPCVersion.UseVisualStyleBackColor = true;
      checkFSUIPCVersion.CheckedChanged += CheckFsuipcVersionCheckedChanged;

      // ignoreLayerConstraints
      resources.ApplyResources(ignoreLayerConstraints, "ignoreLayerConstraints");
      ignoreLayerConstraints.Name = "ignoreLayerConstraints";
      ignoreLayerConstraints.UseVisualStyleBackColor = true;
      ignoreLayerConstraints.CheckedChanged += OnIgnoreLayerConstraintsCheckedChanged;

      // logLevelGroup
      logLevelGroup.Controls.Add(logLevelFull);
      logLevelGroup.Controls.Add(logLevelDebug);
      logLevelGroup.Controls.Add(logLevelInfo);
      resources.ApplyResources(logLevelGroup, "logLevelGroup");
      logLevelGroup.Name = "logLevelGroup";
      logLevelGroup.TabStop = false;

      // logLevelFull
      resources.ApplyResources(logLevelFull, "logLevelFull");
      logLevelFull.Name = "logLevelFull";
      logLevelFull.UseVisualStyleBackColor = true;

      // logLevelDebug
      resources.ApplyResources(logLevelDebug, "logLevelDebug");
      logLevelDebug.Name = "logLevelDebug";
      logLevelDebug.UseVisualStyleBackColor = true;

      // logLevelInfo
      resources.ApplyResources(logLevelInfo, "logLevelInfo");
      logLevelInfo.Checked = true;
      logLevelInfo.Name = "logLevelInfo";
      logLevelInfo.TabStop = true;
      logLevelInfo.UseVisualStyleBackColor = true;

      // autoSurface
      resources.ApplyResources(autoSurface, "autoSurface");
      autoSurface.Name = "autoSurface";
      autoSurface.UseVisualStyleBackColor = true;

      // noEditOnLock
      resources.ApplyResources(noEditOnLock, "noEditOnLock");
      noEditOnLock.Name = "noEditOnLock";
      noEditOnLock.UseVisualStyleBackColor = true;

      // label27
      resources.ApplyResources(label27, "label27");
      label27.Name = "label27";

      // label28
      resources.ApplyResources(label28, "label28");
      label28.Name = "label28";

      // autosaveInterval
      autosaveInterval.DecimalPlaces = 1;
      autosaveInterval.Increment = 0.5M;
      resources.ApplyResources(autosaveInterval, "autosaveInterval");
      autosaveInterval.Maximum = 30M;
      autosaveInterval.Minimum = 1M;
      autosaveInterval.Name = "autosaveInterval";
      autosaveInterval.Value = 5M;

      // label26
      resources.ApplyResources(label26, "label26");
      label26.Name = "label26";

      // label25
      resources.ApplyResources(label25, "label25");
      label25.Name = "label25";

      // messageTimer
      messageTimer.DecimalPlaces = 1;
      messageTimer.Increment = 0.5M;
      resources.ApplyResources(messageTimer, "messageTimer");
      messageTimer.Maximum = 5M;
      messageTimer.Minimum = 1M;
      messageTimer.Name = "messageTimer";
      messageTimer.Value = 1M;

      // groupBox1
      groupBox1.Controls.Add(designerComment);
      groupBox1.Controls.Add(label21);
      groupBox1.Controls.Add(label22);
      groupBox1.Controls.Add(designerInitials);
      resources.ApplyResources(groupBox1, "groupBox1");
      groupBox1.Name = "groupBox1";
      groupBox1.TabStop = false;

      // designerComment
      resources.ApplyResources(designerComment, "designerComment");
      designerComment.Name = "designerComment";

      // label21
      resources.ApplyResources(label21, "label21");
      label21.Name = "label21";

      // label22
      resources.ApplyResources(label22, "label22");
      label22.Name = "label22";

      // designerInitials
      resources.ApplyResources(designerInitials, "designerInitials");
      designerInitials.Name = "designerInitials";

      // foldersTab
      foldersTab.BackColor = Color.FromArgb(192, 255, 255);
      foldersTab.Controls.Add(groupBox5);
      foldersTab.Controls.Add(groupBox4);
      foldersTab.Controls.Add(findPaths);
      foldersTab.Controls.Add(fsPath);
      foldersTab.Controls.Add(setFsFolder);
      foldersTab.Controls.Add(label2);
      resources.ApplyResources(foldersTab, "foldersTab");
      foldersTab.Name = "foldersTab";

      // groupBox5
      groupBox5.Controls.Add(sceneryCfgPath);
      groupBox5.Controls.Add(setSceneryCfgFolder);
      groupBox5.Controls.Add(label32);
      resources.ApplyResources(groupBox5, "groupBox5");
      groupBox5.Name = "groupBox5";
      groupBox5.TabStop = false;

      // sceneryCfgPath
      sceneryCfgPath.BackColor = SystemColors.Info;
      resources.ApplyResources(sceneryCfgPath, "sceneryCfgPath");
      sceneryCfgPath.Name = "sceneryCfgPath";
      sceneryCfgPath.ReadOnly = true;

      // setSceneryCfgFolder
      resources.ApplyResources(setSceneryCfgFolder, "setSceneryCfgFolder");
      setSceneryCfgFolder.Name = "setSceneryCfgFolder";
      setSceneryCfgFolder.UseVisualStyleBackColor = true;
      setSceneryCfgFolder.Click += OnSetSceneryCfgFolderClick;

      // label32
      resources.ApplyResources(label32, "label32");
      label32.Name = "label32";

      // groupBox4
      groupBox4.Controls.Add(fsxBglCompPath);
      groupBox4.Controls.Add(label1);
      groupBox4.Controls.Add(fsxShp2VecPath);
      groupBox4.Controls.Add(getFsxBglCompPath);
      groupBox4.Controls.Add(getFsxShp2VecPath);
      groupBox4.Controls.Add(label31);
      resources.ApplyResources(groupBox4, "groupBox4");
      groupBox4.Name = "groupBox4";
      groupBox4.TabStop = false;

      // fsxBglCompPath
      fsxBglCompPath.BackColor = SystemColors.Info;
      resources.ApplyResources(fsxBglCompPath, "fsxBglCompPath");
      fsxBglCompPath.Name = "fsxBglCompPath";
      fsxBglCompPath.ReadOnly = true;

      // label1
      resources.ApplyResources(label1, "label1");
      label1.Name = "label1";

      // fsxShp2VecPath
      fsxShp2VecPath.BackColor = SystemColors.Info;
      resources.ApplyResources(fsxShp2VecPath, "fsxShp2VecPath");
      fsxShp2VecPath.Name = "fsxShp2VecPath";
      fsxShp2VecPath.ReadOnly = true;

      // getFsxBglCompPath
      resources.ApplyResources(getFsxBglCompPath, "getFsxBglCompPath");
      getFsxBglCompPath.Name = "getFsxBglCompPath";
      getFsxBglCompPath.UseVisualStyleBackColor = true;
      getFsxBglCompPath.Click += OnSetFsxBglCompClick;

      // getFsxShp2VecPath
      resources.ApplyResources(getFsxShp2VecPath, "getFsxShp2VecPath");
      getFsxShp2VecPath.Name = "getFsxShp2VecPath";
      getFsxShp2VecPath.UseVisualStyleBackColor = true;
      getFsxShp2VecPath.Click += OnSetFsxShp2VecPathClick;

      // label31
      resources.ApplyResources(label31, "label31");
      label31.Name = "label31";

      // findPaths
      resources.ApplyResources(findPaths, "findPaths");
      findPaths.Name = "findPaths";
      findPaths.UseVisualStyleBackColor = true;
      findPaths.Click += OnFindPathsClick;

      // fsPath
      fsPath.BackColor = SystemColors.Info;
      resources.ApplyResources(fsPath, "fsPath");
      fsPath.Name = "fsPath";
      fsPath.ReadOnly = true;

      // setFsFolder
      resources.ApplyResources(setFsFolder, "setFsFolder");
      setFsFolder.Name = "setFsFolder";
      setFsFolder.UseVisualStyleBackColor = true;
      setFsFolder.Click += OnSetFsFolderClick;

      // label2
      resources.ApplyResources(label2, "label2");
      label2.Name = "label2";

      // unitsTab
      unitsTab.BackColor = Color.FromArgb(255, 224, 192);
      unitsTab.Controls.Add(label29);
      unitsTab.Controls.Add(parkingRadiusSetting);
      unitsTab.Controls.Add(label4);
      unitsTab.Controls.Add(dimensionSetting);
      unitsTab.Controls.Add(label3);
      unitsTab.Controls.Add(label5);
      unitsTab.Controls.Add(label6);
      unitsTab.Controls.Add(coordSetting);
      unitsTab.Controls.Add(altitudeSetting);
      unitsTab.Controls.Add(distanceSetting);
      resources.ApplyResources(unitsTab, "unitsTab");
      unitsTab.Name = "unitsTab";

      // label29
      resources.ApplyResources(label29, "label29");
      label29.Name = "label29";

      // parkingRadiusSetting
      parkingRadiusSetting.DropDownStyle = ComboBoxStyle.DropDownList;
      parkingRadiusSetting.FormattingEnabled = true;
      resources.ApplyResources(parkingRadiusSetting, "parkingRadiusSetting");
      parkingRadiusSetting.Name = "parkingRadiusSetting";

      // label4
      resources.ApplyResources(label4, "label4");
      label4.Name = "label4";

      // dimensionSetting
      dimensionSetting.DropDownStyle = ComboBoxStyle.DropDownList;
      dimensionSetting.FormattingEnabled = true;
      resources.ApplyResources(dimensionSetting, "dimensionSetting");
      dimensionSetting.Name = "dimensionSetting";

      // label3
      resources.ApplyResources(label3, "label3");
      label3.Name = "label3";

      // label5
      resources.ApplyResources(label5, "label5");
      label5.Name = "label5";

      // label6
      resources.ApplyResources(label6, "label6");
      label6.Name = "label6";

      // coordSetting
      coordSetting.DropDownStyle = ComboBoxStyle.DropDownList;
      coordSetting.FormattingEnabled = true;
      resources.ApplyResources(coordSetting, "coordSetting");
      coordSetting.Name = "coordSetting";

      // altitudeSetting
      altitudeSetting.DropDownStyle = ComboBoxStyle.DropDownList;
      altitudeSetting.FormattingEnabled = true;
      resources.ApplyResources(altitudeSetting, "altitudeSetting");
      altitudeSetting.Name = "altitudeSetting";

      // distanceSetting
      distanceSetting.DropDownStyle = ComboBoxStyle.DropDownList;
      distanceSetting.FormattingEnabled = true;
      resources.ApplyResources(distanceSetting, "distanceSetting");
      distanceSetting.Name = "distanceSetting";

      // parkingTab
      parkingTab.BackColor = Color.FromArgb(192, 255, 192);
      parkingTab.Controls.Add(parkingDefaultUnits);
      parkingTab.Controls.Add(radiusVehicle);
      parkingTab.Controls.Add(label14);
      parkingTab.Controls.Add(radiusRampMilCombat);
      parkingTab.Controls.Add(label15);
      parkingTab.Controls.Add(radiusRampMilCargo);
      parkingTab.Controls.Add(label16);
      parkingTab.Controls.Add(radiusRampGASmall);
      parkingTab.Controls.Add(label17);
      parkingTab.Controls.Add(radiusRampGAMedium);
      parkingTab.Controls.Add(label18);
      parkingTab.Controls.Add(radiusRampGALarge);
      parkingTab.Controls.Add(label19);
      parkingTab.Controls.Add(radiusRampGA);
      parkingTab.Controls.Add(label20);
      parkingTab.Controls.Add(radiusRampCargo);
      parkingTab.Controls.Add(label13);
      parkingTab.Controls.Add(radiusGateSmall);
      parkingTab.Controls.Add(label12);
      parkingTab.Controls.Add(radiusGateMedium);
      parkingTab.Controls.Add(label11);
      parkingTab.Controls.Add(radiusGateHeavy);
      parkingTab.Controls.Add(label10);
      parkingTab.Controls.Add(radiusFuel);
      parkingTab.Controls.Add(label9);
      parkingTab.Controls.Add(radiusDockGA);
      parkingTab.Controls.Add(label8);
      parkingTab.Controls.Add(radiusNone);
      parkingTab.Controls.Add(label7);
      resources.ApplyResources(parkingTab, "parkingTab");
      parkingTab.Name = "parkingTab";

      // parkingDefaultUnits
      resources.ApplyResources(parkingDefaultUnits, "parkingDefaultUnits");
      parkingDefaultUnits.ForeColor = Color.Red;
      parkingDefaultUnits.Name = "parkingDefaultUnits";

      // radiusVehicle
      radiusVehicle.DecimalPlaces = 2;
      radiusVehicle.Increment = 0.01M;
      resources.ApplyResources(radiusVehicle, "radiusVehicle");
      radiusVehicle.Minimum = 2.5M;
      radiusVehicle.Name = "radiusVehicle";
      radiusVehicle.Value = 2.5M;

      // label14
      resources.ApplyResources(label14, "label14");
      label14.Name = "label14";

      // radiusRampMilCombat
      radiusRampMilCombat.DecimalPlaces = 2;
      radiusRampMilCombat.Increment = 0.01M;
      resources.ApplyResources(radiusRampMilCombat, "radiusRampMilCombat");
      radiusRampMilCombat.Minimum = 2.5M;
      radiusRampMilCombat.Name = "radiusRampMilCombat";
      radiusRampMilCombat.Value = 2.5M;

      // label15
      resources.ApplyResources(label15, "label15");
      label15.Name = "label15";

      // radiusRampMilCargo
      radiusRampMilCargo.DecimalPlaces = 2;
      radiusRampMilCargo.Increment = 0.01M;
      resources.ApplyResources(radiusRampMilCargo, "radiusRampMilCargo");
      radiusRampMilCargo.Minimum = 2.5M;
      radiusRampMilCargo.Name = "radiusRampMilCargo";
      radiusRampMilCargo.Value = 2.5M;

      // label16
      resources.ApplyResources(label16, "label16");
      label16.Name = "label16";

      // radiusRampGASmall
      radiusRampGASmall.DecimalPlaces = 2;
      radiusRampGASmall.Increment = 0.01M;
      resources.ApplyResources(radiusRampGASmall, "radiusRampGASmall");
      radiusRampGASmall.Minimum = 2.5M;
      radiusRampGASmall.Name = "radiusRampGASmall";
      radiusRampGASmall.Value = 2.5M;

      // label17
      resources.ApplyResources(label17, "label17");
      label17.Name = "label17";

      // radiusRampGAMedium
      radiusRampGAMedium.DecimalPlaces = 2;
      radiusRampGAMedium.Increment = 0.01M;
      resources.ApplyResources(radiusRampGAMedium, "radiusRampGAMedium");
      radiusRampGAMedium.Minimum = 2.5M;
      radiusRampGAMedium.Name = "radiusRampGAMedium";
      radiusRampGAMedium.Value = 2.5M;

      // label18
      resources.ApplyResources(label18, "label18");
      label18.Name = "label18";

      // radiusRampGALarge
      radiusRampGALarge.DecimalPlaces = 2;
      radiusRampGALarge.Increment = 0.01M;
      resources.ApplyResources(radiusRampGALarge, "radiusRampGALarge");
      radiusRampGALarge.Minimum = 2.5M;
      radiusRampGALarge.Name = "radiusRampGALarge";
      radiusRampGALarge.Value = 2.5M;

      // label19
      resources.ApplyResources(label19, "label19");
      label19.Name = "label19";

      // radiusRampGA
      radiusRampGA.DecimalPlaces = 2;
      radiusRampGA.Increment = 0.01M;
      resources.ApplyResources(radiusRampGA, "radiusRampGA");
      radiusRampGA.Minimum = 2.5M;
      radiusRampGA.Name = "radiusRampGA";
      radiusRampGA.Value = 2.5M;

      // label20
      resources.ApplyResources(label20, "label20");
      label20.Name = "label20";

      // radiusRampCargo
      radiusRampCargo.DecimalPlaces = 2;
      radiusRampCargo.Increment = 0.01M;
      resources.ApplyResources(radiusRampCargo, "radiusRampCargo");
      radiusRampCargo.Minimum = 2.5M;
      radiusRampCargo.Name = "radiusRampCargo";
      radiusRampCargo.Value = 2.5M;

      // label13
      resources.ApplyResources(label13, "label13");
      label13.Name = "label13";

      // radiusGateSmall
      radiusGateSmall.DecimalPlaces = 2;
      radiusGateSmall.Increment = 0.01M;
      resources.ApplyResources(radiusGateSmall, "radiusGateSmall");
      radiusGateSmall.Minimum = 2.5M;
      radiusGateSmall.Name = "radiusGateSmall";
      radiusGateSmall.Value = 2.5M;

      // label12
      resources.ApplyResources(label12, "label12");
      label12.Name = "label12";

      // radiusGateMedium
      radiusGateMedium.DecimalPlaces = 2;
      radiusGateMedium.Increment = 0.01M;
      resources.ApplyResources(radiusGateMedium, "radiusGateMedium");
      radiusGateMedium.Minimum = 2.5M;
      radiusGateMedium.Name = "radiusGateMedium";
      radiusGateMedium.Value = 2.5M;

      // label11
      resources.ApplyResources(label11, "label11");
      label11.Name = "label11";

      // radiusGateHeavy
      radiusGateHeavy.DecimalPlaces = 2;
      radiusGateHeavy.Increment = 0.01M;
      resources.ApplyResources(radiusGateHeavy, "radiusGateHeavy");
      radiusGateHeavy.Minimum = 2.5M;
      radiusGateHeavy.Name = "radiusGateHeavy";
      radiusGateHeavy.Value = 2.5M;

      // label10
      resources.ApplyResources(label10, "label10");
      label10.Name = "label10";

      // radiusFuel
      radiusFuel.DecimalPlaces = 2;
      radiusFuel.Increment = 0.01M;
      resources.ApplyResources(radiusFuel, "radiusFuel");
      radiusFuel.Minimum = 2.5M;
      radiusFuel.Name = "radiusFuel";
      radiusFuel.Value = 2.5M;

      // label9
      resources.ApplyResources(label9, "label9");
      label9.Name = "label9";

      // radiusDockGA
      radiusDockGA.DecimalPlaces = 2;
      radiusDockGA.Increment = 0.01M;
      resources.ApplyResources(radiusDockGA, "radiusDockGA");
      radiusDockGA.Minimum = 2.5M;
      radiusDockGA.Name = "radiusDockGA";
      radiusDockGA.Value = 2.5M;

      // label8
      resources.ApplyResources(label8, "label8");
      label8.Name = "label8";

      // radiusNone
      radiusNone.DecimalPlaces = 2;
      radiusNone.Increment = 0.01M;
      resources.ApplyResources(radiusNone, "radiusNone");
      radiusNone.Minimum = 2.5M;
      radiusNone.Name = "radiusNone";
      radiusNone.Value = 2.5M;

      // label7
      resources.ApplyResources(label7, "label7");
      label7.Name = "label7";

      // imagesTab
      imagesTab.BackColor = Color.FromArgb(255, 200, 192);
      imagesTab.Controls.Add(label24);
      imagesTab.Controls.Add(indexFrom);
      imagesTab.Controls.Add(addIndex);
      imagesTab.Controls.Add(label23);
      imagesTab.Controls.Add(freeName);
      imagesTab.Controls.Add(groupBox2);
      imagesTab.Controls.Add(groupBox3);
      resources.ApplyResources(imagesTab, "imagesTab");
      imagesTab.Name = "imagesTab";

      // label24
      resources.ApplyResources(label24, "label24");
      label24.Name = "label24";

      // indexFrom
      resources.ApplyResources(indexFrom, "indexFrom");
      indexFrom.Name = "indexFrom";

      // addIndex
      resources.ApplyResources(addIndex, "addIndex");
      addIndex.Name = "addIndex";
      addIndex.UseVisualStyleBackColor = true;

      // label23
      resources.ApplyResources(label23, "label23");
      label23.Name = "label23";

      // freeName
      resources.ApplyResources(freeName, "freeName");
      freeName.Name = "freeName";

      // groupBox2
      groupBox2.Controls.Add(wmfFormat);
      groupBox2.Controls.Add(pngFormat);
      groupBox2.Controls.Add(jpgFormat);
      groupBox2.Controls.Add(gifFormat);
      groupBox2.Controls.Add(bmpFormat);
      resources.ApplyResources(groupBox2, "groupBox2");
      groupBox2.Name = "groupBox2";
      groupBox2.TabStop = false;

      // wmfFormat
      resources.ApplyResources(wmfFormat, "wmfFormat");
      wmfFormat.Name = "wmfFormat";
      wmfFormat.UseVisualStyleBackColor = true;

      // pngFormat
      resources.ApplyResources(pngFormat, "pngFormat");
      pngFormat.Name = "pngFormat";
      pngFormat.UseVisualStyleBackColor = true;

      // jpgFormat
      resources.ApplyResources(jpgFormat, "jpgFormat");
      jpgFormat.Name = "jpgFormat";
      jpgFormat.UseVisualStyleBackColor = true;

      // gifFormat
      resources.ApplyResources(gifFormat, "gifFormat");
      gifFormat.Name = "gifFormat";
      gifFormat.UseVisualStyleBackColor = true;

      // bmpFormat
      resources.ApplyResources(bmpFormat, "bmpFormat");
      bmpFormat.Checked = true;
      bmpFormat.Name = "bmpFormat";
      bmpFormat.TabStop = true;
      bmpFormat.UseVisualStyleBackColor = true;

      // groupBox3
      groupBox3.Controls.Add(useAirportName);
      groupBox3.Controls.Add(useAirportId);
      resources.ApplyResources(groupBox3, "groupBox3");
      groupBox3.Name = "groupBox3";
      groupBox3.TabStop = false;

      // useAirportName
      resources.ApplyResources(useAirportName, "useAirportName");
      useAirportName.Name = "useAirportName";
      useAirportName.UseVisualStyleBackColor = true;

      // useAirportId
      resources.ApplyResources(useAirportId, "useAirportId");
      useAirportId.Name = "useAirportId";
      useAirportId.UseVisualStyleBackColor = true;
      useAirportId.CheckedChanged += UseAirportIdCheckedChanged;

      // projectTab
      projectTab.BackColor = Color.WhiteSmoke;
      projectTab.Controls.Add(saveAmlGroupBox);
      projectTab.Controls.Add(defaultSaveXmlFolder);
      projectTab.Controls.Add(defaultCompileFolder);
      projectTab.Controls.Add(label30);
      projectTab.Controls.Add(setDefaultSaveProjectFolder);
      projectTab.Controls.Add(defaultSaveProjectFolder);
      projectTab.Controls.Add(splitCompile);
      projectTab.Controls.Add(groupBox);
      resources.ApplyResources(projectTab, "projectTab");
      projectTab.Name = "projectTab";

      // saveAmlGroupBox
      saveAmlGroupBox.Controls.Add(saveXmlToFolderButton);
      saveAmlGroupBox.Controls.Add(setDefaultXmlSaveFolder);
      saveAmlGroupBox.Controls.Add(saveXmlWithBglButton);
      saveAmlGroupBox.Controls.Add(saveXmlWithProjectButton);
      saveAmlGroupBox.Controls.Add(saveXmlNoButton);
      resources.ApplyResources(saveAmlGroupBox, "saveAmlGroupBox");
      saveAmlGroupBox.Name = "saveAmlGroupBox";
      saveAmlGroupBox.TabStop = false;

      // saveXmlToFolderButton
      resources.ApplyResources(saveXmlToFolderButton, "saveXmlToFolderButton");
      saveXmlToFolderButton.Name = "saveXmlToFolderButton";
      saveXmlToFolderButton.TabStop = true;
      saveXmlToFolderButton.UseVisualStyleBackColor = true;
      saveXmlToFolderButton.CheckedChanged += OnSaveXmlToFolderButtonCheckedChanged;

      // setDefaultXmlSaveFolder
      resources.ApplyResources(setDefaultXmlSaveFolder, "setDefaultXmlSaveFolder");
      setDefaultXmlSaveFolder.Name = "setDefaultXmlSaveFolder";
      setDefaultXmlSaveFolder.UseVisualStyleBackColor = true;
      setDefaultXmlSaveFolder.Click += OnSetDefaultXmlSaveFolderClick;

      // saveXmlWithBglButton
      resources.ApplyResources(saveXmlWithBglButton, "saveXmlWithBglButton");
      saveXmlWithBglButton.Name = "saveXmlWithBglButton";
      saveXmlWithBglButton.TabStop = true;
      saveXmlWithBglButton.UseVisualStyleBackColor = true;
      saveXmlWithBglButton.CheckedChanged += OnSaveXmlWithBglButtonCheckedChanged;

      // saveXmlWithProjectButton
      resources.ApplyResources(saveXmlWithProjectButton, "saveXmlWithProjectButton");
      saveXmlWithProjectButton.Name = "saveXmlWithProjectButton";
      saveXmlWithProjectButton.TabStop = true;
      saveXmlWithProjectButton.UseVisualStyleBackColor = true;
      saveXmlWithProjectButton.CheckedChanged += OnSaveXmlWithProjectButtonCheckedChanged;

      // saveXmlNoButton
      resources.ApplyResources(saveXmlNoButton, "saveXmlNoButton");
      saveXmlNoButton.Name = "saveXmlNoButton";
      saveXmlNoButton.TabStop = true;
      saveXmlNoButton.UseVisualStyleBackColor = true;
      saveXmlNoButton.CheckedChanged += OnSaveXmlNoButtonCheckedChanged;

      // defaultSaveXmlFolder
      defaultSaveXmlFolder.BackColor = SystemColors.Info;
      resources.ApplyResources(defaultSaveXmlFolder, "defaultSaveXmlFolder");
      defaultSaveXmlFolder.Name = "defaultSaveXmlFolder";
      defaultSaveXmlFolder.ReadOnly = true;
      defaultSaveXmlFolder.MouseHover += OnDefaultFolderMouseHover;

      // defaultCompileFolder
      defaultCompileFolder.BackColor = SystemColors.Info;
      resources.ApplyResources(defaultCompileFolder, "defaultCompileFolder");
      defaultCompileFolder.Name = "defaultCompileFolder";
      defaultCompileFolder.ReadOnly = true;
      defaultCompileFolder.MouseHover += OnDefaultFolderMouseHover;

      // label30
      resources.ApplyResources(label30, "label30");
      label30.Name = "label30";

      // setDefaultSaveProjectFolder
      resources.ApplyResources(setDefaultSaveProjectFolder, "setDefaultSaveProjectFolder");
      setDefaultSaveProjectFolder.Name = "setDefaultSaveProjectFolder";
      setDefaultSaveProjectFolder.UseVisualStyleBackColor = true;
      setDefaultSaveProjectFolder.Click += OnSetDefaultSaveProjectFolderClick;

      // defaultSaveProjectFolder
      defaultSaveProjectFolder.BackColor = SystemColors.Info;
      resources.ApplyResources(defaultSaveProjectFolder, "defaultSaveProjectFolder");
      defaultSaveProjectFolder.Name = "defaultSaveProjectFolder";
      defaultSaveProjectFolder.ReadOnly = true;
      defaultSaveProjectFolder.MouseHover += OnDefaultFolderMouseHover;

      // splitCompile
      resources.ApplyResources(splitCompile, "splitCompile");
      splitCompile.Name = "splitCompile";
      splitCompile.UseVisualStyleBackColor = true;

      // groupBox
      groupBox.Controls.Add(compileToCustomFolderButton);
      groupBox.Controls.Add(compileToAddonSceneryButton);
      groupBox.Controls.Add(compileWithProjectFileButton);
      groupBox.Controls.Add(setDefaultCompileFolder);
      resources.ApplyResources(groupBox, "groupBox");
      groupBox.Name = "groupBox";
      groupBox.TabStop = false;

      // compileToCustomFolderButton
      resources.ApplyResources(compileToCustomFolderButton, "compileToCustomFolderButton");
      compileToCustomFolderButton.Name = "compileToCustomFolderButton";
      compileToCustomFolderButton.TabStop = true;
      compileToCustomFolderButton.UseVisualStyleBackColor = true;
      compileToCustomFolderButton.CheckedChanged += OnCompileToCustomFolderButtonCheckedChanged;

      // compileToAddonSceneryButton
      resources.ApplyResources(compileToAddonSceneryButton, "compileToAddonSceneryButton");
      compileToAddonSceneryButton.Name = "compileToAddonSceneryButton";
      compileToAddonSceneryButton.TabStop = true;
      compileToAddonSceneryButton.UseVisualStyleBackColor = true;
      compileToAddonSceneryButton.CheckedChanged += OnCompileToAddonSceneryButtonCheckedChanged;

      // compileWithProjectFileButton
      resources.ApplyResources(compileWithProjectFileButton, "compileWithProjectFileButton");
      compileWithProjectFileButton.Name = "compileWithProjectFileButton";
      compileWithProjectFileButton.TabStop = true;
      compileWithProjectFileButton.UseVisualStyleBackColor = true;
      compileWithProjectFileButton.CheckedChanged += OnCompileWithProjectFileButtonCheckedChanged;

      // setDefaultCompileFolder
      resources.ApplyResources(setDefaultCompileFolder, "setDefaultCompileFolder");
      setDefaultCompileFolder.Name = "setDefaultCompileFolder";
      setDefaultCompileFolder.UseVisualStyleBackColor = true;
      setDefaultCompileFolder.Click += OnSetDefaultCompileFolderClick;

      // updaterTab
      updaterTab.BackColor = Color.Silver;
      updaterTab.Controls.Add(label34);
      updaterTab.Controls.Add(label33);
      updaterTab.Controls.Add(updateReminderFrequency);
      updaterTab.Controls.Add(useUpdateReminder);
      resources.ApplyResources(updaterTab, "updaterTab");
      updaterTab.Name = "updaterTab";

      // updateReminderFrequency
      updateReminderFrequency.Increment = 5M;
      resources.ApplyResources(updateReminderFrequency, "updateReminderFrequency");
      updateReminderFrequency.Maximum = 60M;
      updateReminderFrequency.Minimum = 5M;
      updateReminderFrequency.Name = "updateReminderFrequency";
      updateReminderFrequency.Value = 10M;

      // useUpdateReminder
      resources.ApplyResources(useUpdateReminder, "useUpdateReminder");
      useUpdateReminder.Checked = true;
      useUpdateReminder.CheckState = CheckState.Checked;
      useUpdateReminder.Name = "useUpdateReminder";
      useUpdateReminder.UseVisualStyleBackColor = true;

      // tabImages
      tabImages.ImageStream = (ImageListStreamer)resources.GetObject("tabImages.ImageStream");
      tabImages.TransparentColor = Color.Transparent;
      tabImages.Images.SetKeyName(0, "General Settings.png");
      tabImages.Images.SetKeyName(1, "Folder.png");
      tabImages.Images.SetKeyName(2, "Units.png");

      // label33
      resources.ApplyResources(label33, "label33");
      label33.Name = "label33";

      // label34
      resources.ApplyResources(label34, "label34");
      label34.Name = "label34";

      // ProgramOptions
      AcceptButton = saveButton;
      resources.ApplyResources(this, "$this");
      AutoScaleMode = AutoScaleMode.Dpi;
      CancelButton = cancelButton;
      Controls.Add(flatTabControl1);
      Controls.Add(cancelButton);
      Controls.Add(saveButton);
      FormBorderStyle = FormBorderStyle.FixedDialog;
      MaximizeBox = false;
      MinimizeBox = false;
      Name = "ProgramOptions";

      flatTabControl1.ResumeLayout(false);
      generalTab.ResumeLayout(false);
      generalTab.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)minDragStartDistance).EndInit();
      logLevelGroup.ResumeLayout(false);
      logLevelGroup.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)autosaveInterval).EndInit();
      ((System.ComponentModel.ISupportInitialize)messageTimer).EndInit();
      groupBox1.ResumeLayout(false);
      groupBox1.PerformLayout();
      foldersTab.ResumeLayout(false);
      foldersTab.PerformLayout();
      groupBox5.ResumeLayout(false);
      groupBox5.PerformLayout();
      groupBox4.ResumeLayout(false);
      groupBox4.PerformLayout();
      unitsTab.ResumeLayout(false);
      unitsTab.PerformLayout();
      parkingTab.ResumeLayout(false);
      parkingTab.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)radiusVehicle).EndInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampMilCombat).EndInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampMilCargo).EndInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampGASmall).EndInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampGAMedium).EndInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampGALarge).EndInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampGA).EndInit();
      ((System.ComponentModel.ISupportInitialize)radiusRampCargo).EndInit();
      ((System.ComponentModel.ISupportInitialize)radiusGateSmall).EndInit();
      ((System.ComponentModel.ISupportInitialize)radiusGateMedium).EndInit();
      ((System.ComponentModel.ISupportInitialize)radiusGateHeavy).EndInit();
      ((System.ComponentModel.ISupportInitialize)radiusFuel).EndInit();
      ((System.ComponentModel.ISupportInitialize)radiusDockGA).EndInit();
      ((System.ComponentModel.ISupportInitialize)radiusNone).EndInit();
      imagesTab.ResumeLayout(false);
      imagesTab.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)indexFrom).EndInit();
      groupBox2.ResumeLayout(false);
      groupBox2.PerformLayout();
      groupBox3.ResumeLayout(false);
      groupBox3.PerformLayout();
      projectTab.ResumeLayout(false);
      projectTab.PerformLayout();
      saveAmlGroupBox.ResumeLayout(false);
      saveAmlGroupBox.PerformLayout();
      groupBox.ResumeLayout(false);
      groupBox.PerformLayout();
      updaterTab.ResumeLayout(false);
      updaterTab.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)updateReminderFrequency).EndInit();
      ResumeLayout(false);
    }
  }
}
