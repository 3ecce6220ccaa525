/*
 * Holds the editor's process-wide state as static members of G: settings, selection, undo/redo,
 * zoom and mode, draw properties, file locations and the logger. Static field initializers run
 * first, and then the static constructor fills in defaults for most collections and flags, so code
 * that touches G sees those defaults before its first use. Members the constructor leaves alone,
 * such as Settings, Layers, List and ColorSettings, stay null until other code assigns them, and
 * members that read them, like GridSpacing, depend on that assignment happening first. Path
 * properties are rebuilt on every read from FSEnvironment or the startup folder, so they follow
 * later changes to those locations.
 */
using AMS.Profile;

using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.DrawProperties;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Listers;
using WelnoVex.AirportDesignEditor.ObjectProperties;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.AirportDesignEditor.Repositories;
using WelnoVex.AirportDesignEditor.UndoRedo;
using WelnoVex.General.Interfaces;
using WelnoVex.General.Serializers;
using WelnoVex.General.Wrappers;
using WelnoVex.General;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Types;

using TracerX;
using UMD.HCIL.Piccolo.Event;
using SystemWrapper.IO;

using System;
using System.Collections.Generic;
using System.IO;
using Logos.Utility;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Text;

using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    public static class G
    {
        /// <summary>
        /// Runs once, after the static field initializers and before G is first used; every value
        /// assigned here is the starting state the rest of the editor sees.
        /// </summary>
        static G()
        {
            BuildType = BuildType.Dev;
            HideToolTip = false;
            ArpDrawProperties = new ARPDrawProperties();
            CopiedCoordinates = new FSPoint();
            DefaultBlastFence = new SYRITIAObjectDataSpec();
            DefaultBoundaryFence = new SYRITIAObjectDataSpec();
            EffectsList = new List<string>();
            Group = new StateGroup();
            IssueHandlerActive = false;
            MouseCoordinates = new FSPoint();
            MouseOffset = new PointF(0F, 0F);
            // Index 3 selects 1 from the seven-entry NudgeFactorList set on the next line; any
            // later index must stay between 0 and 6 to be a valid position.
            NudgeFactorIndex = 3;
            NudgeFactorList = new List<double> { 0.01, 0.1, 0.5, 1, 2.5, 5, 10 };
            LibraryObjectDrawProperties = new LibraryObjectDrawProperties();
            ParkingDrawProperties = new ParkingDrawProperties();
            ReferenceOffset = new PointF();
            ReferencePoint = new FSPoint();
            Selection = new SYRITIASelection();
            TaxipathDrawProperties = new TaxipathDrawProperties();
            TaxipointDrawProperties = new TaxipointDrawProperties();
            VertexDrawProperties = new VertexDrawProperties();
            TaxiNameList = new List<WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayName>();
            StockFileFolderIndex = new FSStockFileFolderIndex();
            ProjectIsDirty = false;
            CurrentZoom = 0.25F;
            // Assigned after CurrentZoom, so both start at 0.25; later changes to CurrentZoom do
            // not carry over, because a float is copied by value.
            AirportZoom = CurrentZoom;
            CurrentMode = ModeType.Pointer;
            SyritiaObjectDictionary = new Dictionary<Guid, FSLibraryObjectRecord>();
            ImagePixelFormat = PixelFormat.Format16bppRgb555;
            RKeyIsPressed = false;
            VertexSize = 2F;
            FastRender = false;
            CurrentListType = ListType.NotSet;
            CommandRecords = new List<CommandRecord>();
            DefaultProjectSettings = new ProjectSettings();
            CurrentProjectSettings = new ProjectSettings();
            StockFolderList = new List<string>();
            AircraftInfo = new FSAircraftInfo();
            AirportList = new AirportList();
            TaxiLinkLastSettings = new TaxiLinkLastSettings();
            TaxiLinkDragFactor = 3;
        }

        /// <summary>
        /// Only code inside G can set this, and the static constructor fixes it at Dev.
        /// </summary>
        public static BuildType BuildType { get; private set; }

        public static ColorSettingsRepository ColorSettings { get; set; }
        public static PersistSeparatedValueDatRepository<ColorDataRecord> ColorSettingsSerializer { get; set; }
        public static SignSlopedProperties SlopedSignProperties = new SignSlopedProperties();
        public static Font AltitudeFont = new Font("Arial", 4F);
        public static bool ShowSlopeAltitudes = true;
        public static AirportStockFilesRepository AirportStockFiles { get; set; }
        public static string SelectedCategory;

        public static bool FastRender { get; set; }

        public static FSStockFileFolderIndex StockFileFolderIndex { get; set; }
        public static List<string> StockFolderList { get; set; }
        public static TaxiLinkDefaultSettingsList TaxiLinkDefaults { get; set; }
        public static TaxiLinkLastSettings TaxiLinkLastSettings { get; set; }
        /// <summary>
        /// Rebuilt on each read, so it follows the current FSEnvironment.VersionFolder;
        /// LastLink.bin sits directly in that folder.
        /// </summary>
        public static string TaxiLinkLastSettingsFile
        {
            get { return Path.Combine(FSEnvironment.VersionFolder, "LastLink.bin"); }
        }
        
        public static bool UseAfcadLinkInheritance { get; set; }
        public static AirportList AirportList { get; set; }

        public static int LastSelectedGNB = 0;
        public static bool FpaOpen = false;
        public static bool ReplaceObject = false;
        public static bool UseTS4Terrain = false;
        public static Image BackgroundImageLoadFail;
        /// <summary>
        /// Computed once from the startup folder when G initializes, unlike the path properties
        /// that rebuild on each read.
        /// </summary>
        public static string ThumbNailNotFoundFile = Path.Combine(System.Windows.Forms.Application.StartupPath, "na.bmp");

        public static SYRITIAParkingSpecHandler AirlineSettings { get; set; }

        public static bool NoEditOnLock { get; set; }
        public static bool DisplayIsLocked { get; set; }
        public static MruFiles MruList;
        public static string MruFileListPath;
        public static ToolStripMenuItem MruParentMenuItem;

        public static bool AutoConnectToFs { get; set; }

        public static int MinimumDragStartDistance { get; set; }

        private static Dictionary<Guid, FSLibraryObjectRecord> syritiaObjectList = new Dictionary<Guid, FSLibraryObjectRecord>();

        /// <summary>
        /// Gives one settings file per scenery folder; FSEnvironment.SceneryFile and its FileInfo
        /// must be set before this is read.
        /// </summary>
        public static string ProjectSettingsFilePath
        {
            get
            {
                // A name-based Guid made from the folder path of the scenery file: the same folder
                // always yields the same Guid, so two projects with the same name in different
                // folders get separate files.
                string fileHash = GuidUtility.Create(GuidUtility.UrlNamespace,
                    FSEnvironment.SceneryFile.FileInfo.DirectoryName).ToString();

                // Produces VersionFolder\apsf\<ProjectName>_<guid>.apsf, which lies inside the
                // folder that ProjectSettingsFolder returns.
                return String.Format("{0}\\apsf\\{1}_{2}.apsf", 
                    FSEnvironment.VersionFolder, FSEnvironment.SceneryFile.ProjectName, fileHash);
            }
        }

        public static string ProjectSettingsFolder
        {
            get { return Path.Combine(FSEnvironment.VersionFolder, "apsf"); }
        }

        public static bool MisplacedProjectFileLoadCancelled { get; set; }
        public static string MisplacedProjectFileNewFilename { get; set; }
        public static string AutoSaveFilePath { get; set; }
        public static bool ShowSmallObjectHalos { get; set; }

        public static string CopyPastePath
        {
            get
            {
                // Rebuilt on each read; the copy buffer file sits in the work subfolder under
                // VersionFolder.
                return Path.Combine(FSEnvironment.VersionFolder, @"work\copy.bin");
            }
        }

        public static string SyritiaWorkFolder
        {
            get
            {
                // Unlike CopyPastePath, this is under the application startup folder, so it does
                // not change with FSEnvironment.VersionFolder.
                return Path.Combine(System.Windows.Forms.Application.StartupPath, "!SyritiaTempWorkOnly");
            }
        }
        public static ProjectSettings CurrentProjectSettings { get; set; }
        public static ProjectSettings DefaultProjectSettings { get; set; }

        public static ProjectLoadType ProjectLoadType { get; set; }
        public static bool FileLoadIsStock { get; set; }
        public static bool LoadStockInfo { get; set; }

        public static string UserInitials { get; set; }
        public static DateTime ImportFileLastModified { get; set; }
        public static Font RunwayNumberFont { get; set; }

        public static PrivateFontCollection Fonts { get; set; }

        /// <summary>
        /// Each remote update source is paired with a local destination under the startup folder;
        /// the updater info file goes in that folder's global subfolder.
        /// </summary>
        public static string VersionUpdateInformationSource = "http://updates.example/version.txt";
        public static string VersionUpdateInformationDest = Path.Combine(System.Windows.Forms.Application.StartupPath, "version.txt");
        public static string CheckForUpdateInformationSource = "http://updates.example/syritia_updater_info.dat";
        public static string CheckForUpdateInformationDest = Path.Combine(System.Windows.Forms.Application.StartupPath, @"global\syritia_updater_info.dat");

        public static string PatchUpdateInstallerPath = string.Empty;
       
        /// <summary>
        /// These are public fields of interface type, so other implementations can be assigned in
        /// place of the default wrappers for file, path and directory calls.
        /// </summary>
        public static IFileWrap FileManager = new FileWrap();
        public static IPathWrap PathManager = new PathWrap();
        public static IDirectoryWrap DirectoryManager = new DirectoryWrap();

        /// <summary>
        /// Interface-typed like the file wrappers above, so any other IMessageBox implementation
        /// can be assigned here.
        /// </summary>
        public static IMessageBox MessageBox = new MessageBoxWrapper();
        public static List<CommandRecord> CommandRecords { get; set; }
        public static int TaxiLinkDragFactor { get; set; }
        public static bool IgnoreLayerConstraints { get; set; }
        public static Version AppVersion = new Version();

        public static ListType CurrentListType { get; set; }

        public static SYRITIAGrid Grid = new SYRITIAGrid();

        public static bool LoadingProject { get; set; }
        public static List<string> ProjectLoadIssues;

        public static PInputEventArgs InputEventArgs { get; set; }

        public static bool RKeyIsPressed { get; set; }
        public static bool DKeyIsPressed { get; set; }
        public static bool ReadOnlyInstance = false;
        public static bool IncludeProjectInSendLog = false;

        public static PixelFormat ImagePixelFormat { get; set; }

        public static float CurrentZoom { get; set; }
        public static float AirportZoom { get; set; }
        public static ModeType CurrentMode { get; set; }

        public static double DefaultTaxiWidth { get; set; }
        public static RunwaySurface DefaultTaxiSurface { get; set; }

        public static bool ProjectIsDirty { get; set; }
        public static DateTime LastAutoSaveTime { get; set; }

        public static string ApproachInEditor;

        public static List<WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayName> TaxiNameList { get; set; }

        public static Dictionary<string, ShapeLayerRecord> LayerRecords = new Dictionary<string, ShapeLayerRecord>();

        #region Drawing Properties

        public static float GridSpacing
        {
            get
            {
                // The stored value is in meters; with no saved value, the default is 500 m, or
                // 457.2 m when units are feet. Settings must already be assigned, because neither
                // this class nor its constructor sets it.
                float def_GridSpacing = 500;
                if (DefinedUnits.Dimension == DimensionUnits.Feet)
                {
                    def_GridSpacing = 457.2F; // approx. 1500 feet in meters
                }
                // The value is returned as stored, with no conversion back to feet.
                return (float)G.Settings.GetValue("UNITS", "gridSpacing", def_GridSpacing);
            }
            set
            {
                if (DefinedUnits.Dimension == DimensionUnits.Meters)
                {
                    G.Settings.SetValue("UNITS", "gridSpacing", value);
                }
                else
                {
                    // A value given in feet is divided by 3.28084 before storing; setting 1500
                    // stores about 457.2, matching the feet default in the getter.
                    G.Settings.SetValue("UNITS", "gridSpacing", value / 3.28084F);
                }
            }
        }
        
        public static ARPDrawProperties ArpDrawProperties { get; set; }
        public static ParkingDrawProperties ParkingDrawProperties { get; set; }
        public static TaxipathDrawProperties TaxipathDrawProperties { get; set; }
        public static TaxipointDrawProperties TaxipointDrawProperties { get; set; }
        public static LibraryObjectDrawProperties LibraryObjectDrawProperties { get; set; }
        public static VertexDrawProperties VertexDrawProperties { get; set; }

        #endregion

        public static RunwaySurface DefaultApronSurface { get; set; }

        public static Lister List { get; set; }

        public static SYRITIAObjectDataSpec DefaultBlastFence { get; set; }
        public static SYRITIAObjectDataSpec DefaultBoundaryFence { get; set; }

        /// <summary>
        /// Starts at NotDragging from its initializer; the DragStatus property only reads and
        /// writes this field.
        /// </summary>
        private static SYRITIADragStatus dragStatus = SYRITIADragStatus.NotDragging;
        public static SYRITIADragStatus DragStatus
        {
            get { return dragStatus; }
            set { dragStatus = value; }
        }

        public static SYRITIAShapeBase RotatingObject { get; set; }

        public static PointF MousePositionPoint { get; set; }

        public static FSPoint CopiedCoordinates { get; set; }

        public static string CurrentPickedObjectID { get; set; }

        public static bool HideToolTip { get; set; }

        
        public static Ini Settings { get; set; }
        public static StateGroup Group { get; set; }

        /// <summary>
        /// Created by its field initializer, so a manager exists before any other code runs; the
        /// setter can replace it with another instance.
        /// </summary>
        static UndoRedoManager undoRedoManager = new UndoRedoManager();

        public static UndoRedoManager UndoRedoManager
        {
            get { return undoRedoManager; }
            set { undoRedoManager = value; }
        }

        public static SYRITIACommonPropertiesDialog PropertyDialog { get; set; }
        public static SYRITIASelection Selection { get; set; }
        /// <summary>
        /// Raised only by the IssueHandlerCanRun setter, which skips the call while nothing is
        /// subscribed.
        /// </summary>
        public static event IssueHandlerCanRunChangedDelegate IssueHandlerCanRunChanged;

        public static Dictionary<Guid, FSLibraryObjectRecord> SyritiaObjectDictionary { get; set; }
 
        public static bool NewUser { get; set; }

        #region Mouse Coordinates

        /// <summary>
        /// This object is a Flightsim Point independent of GDI+. 
        /// </summary>
        public static FSPoint MouseCoordinates { get; set; }

        /// <summary>
        /// This shows the difference of the last reference point in meters.
        /// </summary>
        public static PointF MouseOffset { get; set; }

        /// <summary>
        /// This shows the difference in meters of the current mouse coordinates
        /// from the position of zero mouse offset. 
        /// </summary>
        public static PointF ReferenceOffset { get; set; }

        /// <summary>
        /// This is updateable, and it sets one end of a line that shows the offset
        /// of the mouse from a known point.
        /// </summary>
        public static FSPoint ReferencePoint { get; set; }

        #endregion

        #region "Effects Paths / prop effects"

        public static List<string> EffectsList { get; set; }

        public static string EffectsPath { get; set; }
        public static bool EffectsPathFound { get; set; }

        #endregion

        #region Pro Drafting Keys

        public static bool ProKeyActive { get; set; }
        /// <summary>
        /// Position in NudgeFactorList; the static constructor starts it at 3.
        /// </summary>
        public static int NudgeFactorIndex { get; set; }

        // start with 10 mm and work up to 10 meters
        public static List<double> NudgeFactorList { get; private set; }

        #endregion

        #region AircraftList

        public static float AircraftSize { get; set; }

        public static FSAircraftInfo AircraftInfo { get; set; }

        #endregion

        #region Network Operations (Shared Library

        public static bool IssueHandlerActive { get; set; }

        #endregion

        #region	Shapes and Layers

        static bool issueHandlerCanRun = false;
        public static bool IssueHandlerCanRun
        {
            get { return issueHandlerCanRun; }
            // Subscribers get the new value before the field is stored, so a handler that reads
            // IssueHandlerCanRun still sees the old value. The event fires on every set, even when
            // the value is unchanged.
            set { 
                if (IssueHandlerCanRunChanged != null)
                    IssueHandlerCanRunChanged(value);
                issueHandlerCanRun = value; }
        }

        #endregion

        public static AutoScaleMode FormAutoScaleMode { get; set; }
        public static float VertexSize { get; set; }
        public static IADELayerCollection Layers { get; set; }
        public static string LogLevel { get; set; }

        public static bool SendingLog = false;

        public static bool Night = false;
        public static float NightDarkenFactor { get; set; }
        /// <summary>
        /// The logger is fetched by the name "SYRITIA" once, when the class is initialized.
        /// </summary>
        public static TracerX.Logger SYRITIALogger = TracerX.Logger.GetLogger("SYRITIA");

    }
}
