using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using BrightIdeasSoftware;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor.Listers {
    /// <summary>
    /// Lists the library objects placed in the current scenery file that are not counted as stock,
    /// one row per GUID, and leaves out the airport's own models.
    /// </summary>
    public class LibraryAnalyze : Form {
        private List<LibraryObject> objectsInFile;
        private List<LibraryRecord> libraryRecords;
        private Dictionary<Guid, LibraryRecord> libraryObjectsFound;
        private Button GetList;
        private Button close;
        private OLVColumn nameColumn;
        private ObjectListView libraryList;
        private OLVColumn libraryColumn;
        private OLVColumn nameCol;
        private OLVColumn guidColumn;
        private HelpProvider HelpProviderHG;
        private IContainer components = null;

        public LibraryAnalyze() {
            InitializeComponent();
            GenerateList();

            }

        private void OnGetListClick(object sender, EventArgs e)
            {
            GenerateList();
            }

        /// <summary>
        /// All three collections are rebuilt on each call, so pressing Get List again replaces the
        /// rows instead of adding to them.
        /// </summary>
        private void GenerateList()
            {
            objectsInFile = new List<LibraryObject>();
            libraryRecords = new List<LibraryRecord>();
            libraryObjectsFound = new Dictionary<Guid, LibraryRecord>();
            foreach (var obj in FSEnvironment.SceneryFile.Items)
                {
                if(obj.Type == SceneryObjectType.LibraryObject)
                    {
                    // Only the first child of each library-object item is read, and the cast
                    // throws if that child is not a LibraryObject.
                    var libObj = (LibraryObject) obj.Items[0];
                    objectsInFile.Add(libObj);
                    }
                }

            foreach(LibraryObject libraryObject in objectsInFile)
                {
                bool libraryObjectKnown = false;
                var record = new LibraryRecord();
                foreach(var obj in G.SyritiaObjectDictionary)
                    {
                    if (obj.Key == libraryObject.GUID) {
                        var fslObjectRecord = obj.Value;
                        record = new LibraryRecord(fslObjectRecord.Library, fslObjectRecord.GUID, fslObjectRecord.Name);
                        // IsStock holds for any library name other than "Unknown", so a dictionary
                        // match is listed only when its library is "Unknown".
                        if (!libraryObjectsFound.ContainsKey(record.Guid) && !record.IsStock) 
                            libraryObjectsFound.Add(record.Guid, record);
                        libraryObjectKnown = true;
                        break;
                        }
                    }

                if(libraryObjectKnown) continue;
                {
                // An unmatched GUID gets the library "Unknown" and an empty name. IsStock is then
                // false, so only duplicates and user models are filtered out.
                record = new LibraryRecord("Unknown", libraryObject.GUID, String.Empty);
                if (!libraryObjectsFound.ContainsKey(record.Guid) && !record.IsStock && !ObjectIsUserModel(record)) 
                        libraryObjectsFound.Add(record.Guid, record);
                }
                }
            foreach (KeyValuePair<Guid, LibraryRecord> guidEntry in libraryObjectsFound)
                {
                libraryRecords.Add(guidEntry.Value);
                }
            libraryList.SetObjects(libraryRecords);

            }

        /// <summary>
        /// The model list is fetched again on every call, which is once per unmatched object.
        /// </summary>
        private bool ObjectIsUserModel(LibraryRecord record)
            {
            return U.GetModelList(FSEnvironment.CurrentAirport).Any(model => model.Guid == record.Guid);
            }

        private void OnCloseClick(object sender, EventArgs e)
            {
            Close();
            }
        /// <summary>
        /// Enter refreshes the list and Escape closes, whichever control has focus. Returning true
        /// keeps the key from reaching that control.
        /// </summary>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData) {
            if (keyData == Keys.Return)
                {
                GetList.PerformClick();
                return true;
                }
            if (keyData == Keys.Escape)
                {
                close.PerformClick();
                return true;
                }
            return base.ProcessCmdKey(ref msg, keyData);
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
            var resources = new ComponentResourceManager(typeof(LibraryAnalyze));
            this.nameColumn = new OLVColumn();
            this.GetList = new Button();
            this.close = new Button();
            this.libraryList = new ObjectListView();
            this.libraryColumn = new OLVColumn();
            this.nameCol = new OLVColumn();
            this.guidColumn = new OLVColumn();
            this.HelpProviderHG = new HelpProvider();
            ((ISupportInitialize)(this.libraryList)).BeginInit();
            this.SuspendLayout();
            // 
            // nameColumn
            // 
            this.nameColumn.AspectName = "Name";
            this.nameColumn.CellPadding = null;
            resources.ApplyResources(this.nameColumn, "nameColumn");
            // 
            // GetList
            // 
            resources.ApplyResources(this.GetList, "GetList");
            this.HelpProviderHG.SetHelpKeyword(this.GetList, resources.GetString("GetList.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this.GetList, ((HelpNavigator)(resources.GetObject("GetList.HelpNavigator"))));
            this.GetList.Name = "GetList";
            this.HelpProviderHG.SetShowHelp(this.GetList, ((bool)(resources.GetObject("GetList.ShowHelp"))));
            this.GetList.UseVisualStyleBackColor = true;
            this.GetList.Click += new EventHandler(this.OnGetListClick);
            // 
            // close
            // 
            resources.ApplyResources(this.close, "close");
            this.HelpProviderHG.SetHelpKeyword(this.close, resources.GetString("close.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this.close, ((HelpNavigator)(resources.GetObject("close.HelpNavigator"))));
            this.close.Name = "close";
            this.HelpProviderHG.SetShowHelp(this.close, ((bool)(resources.GetObject("close.ShowHelp"))));
            this.close.UseVisualStyleBackColor = true;
            this.close.Click += new EventHandler(this.OnCloseClick);
            // 
            // libraryList
            // 
            this.libraryList.AllColumns.Add(this.libraryColumn);
            this.libraryList.AllColumns.Add(this.nameCol);
            this.libraryList.AllColumns.Add(this.guidColumn);
            resources.ApplyResources(this.libraryList, "libraryList");
            this.libraryList.Columns.AddRange(new ColumnHeader[] {
                this.libraryColumn,
                this.nameCol,
                this.guidColumn});
            this.libraryList.GridLines = true;
            this.HelpProviderHG.SetHelpKeyword(this.libraryList, resources.GetString("libraryList.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this.libraryList, ((HelpNavigator)(resources.GetObject("libraryList.HelpNavigator"))));
            this.libraryList.Name = "libraryList";
            this.HelpProviderHG.SetShowHelp(this.libraryList, ((bool)(resources.GetObject("libraryList.ShowHelp"))));
            this.libraryList.UseCompatibleStateImageBehavior = false;
            this.libraryList.View = View.Details;
            // 
            // libraryColumn
            // 
            this.libraryColumn.AspectName = "Library";
            this.libraryColumn.CellPadding = null;
            resources.ApplyResources(this.libraryColumn, "libraryColumn");
            // 
            // nameCol
            // 
            this.nameCol.AspectName = "Name";
            this.nameCol.CellPadding = null;
            this.nameCol.FillsFreeSpace = true;
            resources.ApplyResources(this.nameCol, "nameCol");
            // 
            // guidColumn
            // 
            this.guidColumn.AspectName = "Guid";
            this.guidColumn.CellPadding = null;
            resources.ApplyResources(this.guidColumn, "guidColumn");
            // 
            // HelpProviderHG
            // 
            resources.ApplyResources(this.HelpProviderHG, "HelpProviderHG");
            // 
            // LibraryAnalyze
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.libraryList);
            this.Controls.Add(this.close);
            this.Controls.Add(this.GetList);
            this.FormBorderStyle = FormBorderStyle.SizableToolWindow;
            this.HelpProviderHG.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.HelpProviderHG.SetHelpNavigator(this, ((HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "LibraryAnalyze";
            this.HelpProviderHG.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            ((ISupportInitialize)(this.libraryList)).EndInit();
            this.ResumeLayout(false);
            }
        }

#if LIBRARY_RECORD_STRUCT // the fuller LibraryRecord class in MainEditor.Listers.cs is built
    struct LibraryRecord {
        public LibraryRecord(string pLibrary, Guid pGuid, string pName)
            {
            Library = pLibrary;
            Guid = pGuid;
            Name = pName;
            }


        public string Library { get; set; }
        public Guid Guid { get; set; }
        public string Name { get; set; }
        /// <summary>
        /// Compared with the literal "Unknown", so a null library, as in a default record, counts
        /// as stock.
        /// </summary>
        public bool IsStock => Library != "Unknown";
        }
#endif
}
