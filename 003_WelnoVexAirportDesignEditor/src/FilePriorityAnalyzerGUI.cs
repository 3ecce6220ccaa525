/*
 * Scans scenery folders for files tied to one airport ident, lists them in a grid, and lets the
 * user open, rename, disable, enable or delete a listed file, or merge them all into the open
 * scenery with Load All. A scan first checks the ident against the stock airport list, then passes
 * the checkbox options to the controller and shows any messages it reports. DisplayResults then
 * refills the list, storing each record in its item's Tag. Selecting a row runs SetDisplayOptions,
 * which enables buttons to suit that record, and every file operation rescans afterwards so the
 * grid matches the disk. The loading flag keeps the Include in Load All handler quiet while code
 * rather than the user changes the controls.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.Scanners;
using WelnoVex.Flightsim.Types;
using WelnoVex.General.Messaging;
using WelnoVex.General.Progress;

namespace WelnoVex.AirportDesignEditor
{
    public partial class FilePriorityAnalyzerGUI : Form
    {
        /// <summary>
        /// Holds the result of the last scan; DisplayResults, Load All and ProcessNonStockFile read
        /// MatchingFiles() and Filter.ScanIdent from it, so they rely on a scan having run.
        /// </summary>
        private readonly SceneryInformationController controller;
        private OpenFileDialog dg;
        /// <summary>
        /// Does the stripping and merging work that Load All relies on.
        /// </summary>
        private readonly FilePriorityAnalzerGUIServices services;
        /// <summary>
        /// True while controls are being filled by code; OnIncludeInLoadAllCheckedChanged returns
        /// at once while it is set.
        /// </summary>
        private bool loading;
        private bool findingIdents;

        /// <summary>
        /// Raised by the Open button with the full path of the selected file.
        /// </summary>
        public event OpenBglFileDelegate OpenBglFile;

        /// <summary>
        /// Raised by LoadStockAirport; a handler can set Cancel on the arguments to stop Load All
        /// before any file is merged.
        /// </summary>
        public event OpenStockAirportDelegate OpenStockAirport;

        /// <summary>
        /// Raised with true once Load All has merged every eligible file.
        /// </summary>
        public event LoadAllCompletedDelegate LoadAllCompleted;

        /// <summary>
        /// Raised from OnFormClosing when the form is closing.
        /// </summary>
        public event FpaClosingDelegate Closing;

        /// <summary>
        /// Builds the controls, wires the controller and restores saved options, with loading held
        /// true throughout.
        /// </summary>
        public FilePriorityAnalyzerGUI()
        {
            loading = true;
            InitializeComponent();
            controller = new SceneryInformationController();
            // Folder-not-found reports from the controller are shown as a message box by
            // OnControllerFolderNotFound.
            controller.FolderNotFound += OnControllerFolderNotFound;
            services = new FilePriorityAnalzerGUIServices();
            Initialize();
            loading = false;
            // 460 is also the expanded height that OnRollupButtonClick restores.
            Height = 460;
            Width = 950;
        }

        private void Initialize()
        {
            findingIdents = false;
            // The checkboxes are restored before identToFind gets any text, so their
            // CheckedChanged handlers see an empty ident and do not write the values straight
            // back. The keys must match the ones those handlers write.
            includeInActiveSceneryAreas.Checked = G.Settings.GetValue("SCANNER", "ShowOnlyActiveSceneryFolders", true);
            includePreLoadFiles.Checked = G.Settings.GetValue("SCANNER", "IgnorePreLoadFiles", true);
            includeStockFolders.Checked = G.Settings.GetValue("SCANNER", "IncludeStockFiles", false);
            includeSceneryObjectFiles.Checked = G.Settings.GetValue("SCANNER", "IncludeSOFiles", false);
            scanProgressBar.Visible = false;
            // The ident is prefilled only when a scenery file is open; otherwise it stays empty
            // and Scan will ask for one.
            if (FSEnvironment.SceneryFile != null)
                identToFind.Text = FSEnvironment.CurrentAirport.ICAO;
            // The action buttons stay off until a row is selected and SetDisplayOptions decides
            // which ones apply.
            openButton.Enabled = false;
            renameFileButton.Enabled = false;
            disableFileButton.Enabled = false;
            enableFileButton.Enabled = false;
            deleteFileButton.Enabled = false;
            loadAllButton.Enabled = false;
            loadAllRadiusUnits.Text = DefinedUnits.DimensionUnitsLabel(false);
            // The stored radius, 5000 by default, is scaled when dimensions are in meters: 5000 ×
            // 3.2808399… ≈ 16404.2, well under the control's Maximum of 100000. A value above that
            // Maximum would make NumericUpDown throw.
            double num = G.Settings.GetValue("GENERAL", "LoadAllRadius", 5000.0);
            if (DefinedUnits.Dimension == DimensionUnits.Meters)
                num *= 3.2808399200439453;
            loadAllRadius.Value = (decimal) num;
        }

        /// <summary>
        /// Runs a scan for the typed ident and, on success, shows the results with the first row
        /// selected.
        /// </summary>
        private void Scan()
        {
            if (identToFind.Text == string.Empty)
            {
                MessageBox.Show("Please enter an Airport Identifier code.", "Scan", MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation);
            }
            else
            {
                // Only idents in the stock airport list are accepted; a failed lookup throws and
                // ends up in the catch below.
                try
                {
                    FSNameRecord nameRecord = FSGlobal.StockAirportList[identToFind.Text.ToUpper()];
                }
                catch
                {
                    MessageBox.Show("The Airport Identifier code entered is not available", "Scan",
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }
                // The progress handler is attached before the scan, because the scan reports its
                // progress through it while it runs.
                ProgressController.ProgressEvent += ProgressControllerProgressEvent;
                Cursor = Cursors.WaitCursor;
                scanButton.Enabled = false;
                findingIdents = false;
                MessageService messageService;
                try
                {
                    // The scan arguments reflect the checkbox states at the moment of the click,
                    // plus the scan type chosen by GetScanType.
                    messageService = controller.Scan(new SceneryScanArgs
                    {
                        Version = FSEnvironment.TargetVersion,
                        ScanType = GetScanType(),
                        ScanIdent = identToFind.Text.ToUpper(),
                        IncludePreLoadFiles = includePreLoadFiles.Checked,
                        IncludeInActiveSceneryAreas = includeInActiveSceneryAreas.Checked,
                        IncludeStockFolders = includeStockFolders.Checked
                    });
                }
                catch (ArgumentNullException ex)
                {
                    // Argument errors show their own message; a missing config file gets fixed
                    // text; any other exception shows its full ToString(). The specific catches
                    // have to come before the general one.
                    CleanUpAfterException(ex.Message);
                    return;
                }
                catch (ArgumentOutOfRangeException ex)
                {
                    CleanUpAfterException(ex.Message);
                    return;
                }
                catch (FileNotFoundException)
                {
                    CleanUpAfterException("The scenery config file was not found");
                    return;
                }
                catch (Exception ex)
                {
                    CleanUpAfterException(ex.ToString());
                    return;
                }
                Cursor = Cursors.Default;
                // Any messages collected during the scan are shown in a modal dialog before the
                // results are.
                List<IMessage> messages = messageService.GetMessages();
                if (messages.Count > 0)
                {
                    MessagesGUI messagesGui = new MessagesGUI(messageService.GetMessages());
                    messagesGui.ShowDialog();
                }
                scanButton.Enabled = true;
                // After a failed scan the list is not refreshed, so it keeps whatever it showed
                // before.
                if (messageService.GotFailedMessage())
                    return;
                findingIdents = true;
                DisplayResults(0);
            }
        }

        /// <summary>
        /// Shows the second comma-separated field of the message as the folder name in the error
        /// box.
        /// </summary>
        private void OnControllerFolderNotFound(string message)
        {
            string[] strArray = message.Split(new char[1]
            {
                ','
            });
            int num = (int) MessageBox.Show(
                "The Airport stock folder " + strArray[1] + " could not be found.  Please check your settings",
                "Airport Stock Folder", MessageBoxButtons.OK, MessageBoxIcon.Hand);
        }

        /// <summary>
        /// Picks the scan type from whether the typed ident is the open airport and whether scenery
        /// objects are wanted. With EGLL open: EGLL plus objects gives AirportWitSceneryObjIdent,
        /// EGLL without gives AirportWithIdent, EGKK plus objects gives SceneryObjWIthIdent, and
        /// EGKK without objects falls back to AirportWithIdent.
        /// </summary>
        private SceneryScanType GetScanType()
        {
            bool flag = true;
            // With no scenery file open there is no current airport to compare, so the ident
            // counts as not matching.
            if (FSEnvironment.SceneryFile == null)
            {
                flag = false;
            }
            else
            {
                flag = FSEnvironment.CurrentAirport.ICAO.ToUpper() == identToFind.Text.ToUpper();
            }
            if (flag && includeSceneryObjectFiles.Checked)
            {
                return SceneryScanType.AirportWitSceneryObjIdent;
            }
            else if (flag && !includeSceneryObjectFiles.Checked)
            {
                return SceneryScanType.AirportWithIdent;
            }
            else if (!flag && includeSceneryObjectFiles.Checked)
            {
                return SceneryScanType.SceneryObjWIthIdent;
            }
            else return SceneryScanType.AirportWithIdent;
        }

        /// <summary>
        /// Drives the progress bar from the scan's progress events.
        /// </summary>
        private void ProgressControllerProgressEvent(IProgressMessage message)
        {
            switch (message.Status)
            {
                case ProgressStatus.Start:
                    scanProgressBar.Visible = true;
                    // Start supplies the total, and each later Update value has to stay between 0
                    // and that Maximum or assigning it to the bar throws.
                    scanProgressBar.Maximum = message.Value;
                    scanProgressBar.Value = 0;
                    break;
                case ProgressStatus.Update:
                    // The scan runs on the UI thread, so DoEvents is what lets the bar repaint
                    // between updates.
                    Application.DoEvents();
                    scanProgressBar.Value = message.Value;
                    break;
                case ProgressStatus.End:
                    scanProgressBar.Visible = false;
                    break;
            }
        }

        /// <summary>
        /// Undoes the state Scan set up before the failure: detaches progress subscribers, shows
        /// the error, posts a Failed message, and restores the button, bar and cursor.
        /// </summary>
        private void CleanUpAfterException(string message)
        {
            // This clears every progress subscriber, not only this form's handler.
            ProgressController.ClearEventSubscribers();
            MessageBox.Show(message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            WelnoVex.General.Messaging.Message.NewMessage(new MessageArgs()
            {
                Status = MessageType.Failed,
                Message = message
            });
            scanButton.Enabled = true;
            scanProgressBar.Visible = false;
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Rebuilds the grid from the controller's matching files and selects the row at index.
        /// </summary>
        private void DisplayResults(int index)
        {
            loading = true;
            resultsListView.Items.Clear();
            resultsListView.MultiSelect = false;
            foreach (FSSceneryInformationRecord @record in controller.MatchingFiles())
            {
                // The layer is padded with two spaces and four digits, so layer 12 shows as "
                // 0012".
                ListViewItem listViewItem = new ListViewItem(record.Layer.ToString("  0000"))
                {
                    ToolTipText = record.FullPath
                };
                string str = record.LayerIsActive ? "Yes" : "No";
                // The sub-items are added in the same order as the designer's columns: Active,
                // Folder, FileName, Enabled, Stock, Apt, Load All.
                listViewItem.SubItems.Add(str);
                listViewItem.SubItems.Add(record.Folder);
                listViewItem.SubItems.Add(record.Filename);
                str = record.Enabled ? "Yes" : "No";
                listViewItem.SubItems.Add(str);
                str = record.IsStock ? "Yes" : "No";
                listViewItem.SubItems.Add(str);
                str = record.ContainsAirport ? "Yes" : "No";
                listViewItem.SubItems.Add(str);
                str = record.IncludeInLoadAll ? "Yes" : "No";
                listViewItem.SubItems.Add(str);
                // Icon precedence: stock is 5, then disabled is 2, then an active layer is 3,
                // otherwise 0.
                if (record.IsStock)
                    listViewItem.ImageIndex = 5;
                else if (!record.Enabled)
                    listViewItem.ImageIndex = 2;
                else
                    listViewItem.ImageIndex = record.LayerIsActive ? 3 : 0;
                // GetCurrentRecord and the Open button get the record back from this Tag.
                listViewItem.Tag = record;
                resultsListView.Items.Add(listViewItem);
            }
            // Only an empty list is guarded against; index must be a valid row when the list has
            // items. Selecting the row fires SelectedIndexChanged, which runs SetDisplayOptions.
            if (resultsListView.Items.Count > 0)
                resultsListView.Items[index].Selected = true;
            ActiveControl = resultsListView;
            loading = false;
        }

        private string GetPathToSceneryCfgFile()
        {
            dg = new OpenFileDialog();
            dg.ShowDialog();
            return dg.FileName;
        }

        /// <summary>
        /// Sets the name box and buttons to suit the selected record; needs a row to be selected.
        /// </summary>
        private void SetDisplayOptions()
        {
            FSSceneryInformationRecord currentRecord = GetCurrentRecord();
            // The name box holds the file name without its extension, and it is read-only in
            // effect for stock files.
            name.Text = Path.GetFileNameWithoutExtension(currentRecord.Filename);
            name.Enabled = !currentRecord.IsStock;
            // Open is offered only for non-stock files that contain an airport.
            openButton.Enabled = currentRecord.ContainsAirport && !currentRecord.IsStock;
            deleteFileButton.Enabled = !currentRecord.IsStock;
            // Disable applies only to non-stock files whose extension is ".bgl". Enable applies
            // only to ".adedis", the extension that Disable gives a file.
            disableFileButton.Enabled = !currentRecord.IsStock && currentRecord.Extension == ".bgl";
            enableFileButton.Enabled = currentRecord.Extension == ".adedis";
            loadAllButton.Enabled = true;
            // Rename stays off until the user types in the name box (see OnNameKeyDown).
            renameFileButton.Enabled = false;
            includeInLoadAll.Checked = currentRecord.IncludeInLoadAll;
            includeInLoadAll.Enabled = !currentRecord.IsStock;
        }

        /// <summary>
        /// Returns the first selected item's Tag; it throws if nothing is selected, so callers need
        /// a selection first.
        /// </summary>
        private FSSceneryInformationRecord GetCurrentRecord()
        {
            return (FSSceneryInformationRecord) resultsListView.SelectedItems[0].Tag;
        }

        private void OnCloseButtonClick(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Saves the option only when an ident has been entered; this also skips the save during
        /// Initialize.
        /// </summary>
        private void OnIgnorePreLoadFilesCheckedChanged(object sender, EventArgs e)
        {
            if (identToFind.Text == string.Empty)
                return;
            G.Settings.SetValue("SCANNER", "IgnorePreLoadFiles", (object) includePreLoadFiles.Checked);
        }

        /// <summary>
        /// Enter in the ident box runs the same scan as the Scan button.
        /// </summary>
        private void OnIdentToFindKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode != Keys.Return)
                return;
            findingIdents = true;
            Scan();
            ActiveControl = resultsListView;
            findingIdents = false;
        }

        private void OnShowOnlyActiveSceneryAreasCheckedChanged(object sender, EventArgs e)
        {
            if (identToFind.Text == string.Empty)
                return;
            G.Settings.SetValue("SCANNER", "ShowOnlyActiveSceneryFolders",
                (object) includeInActiveSceneryAreas.Checked);
        }

        private void OnIncludeStockFilesCheckedChanged(object sender, EventArgs e)
        {
            if (identToFind.Text == string.Empty)
                return;
            G.Settings.SetValue("SCANNER", "IncludeStockFiles", (object) includeStockFolders.Checked);
        }

        /// <summary>
        /// Deletes the selected file from disk after confirmation, then rescans so the grid no
        /// longer lists it.
        /// </summary>
        private void OnDeleteButtonClick(object sender, EventArgs e)
        {
            // With OKCancel only OK or Cancel can come back; OK carries on past the switch.
            switch (MessageBox.Show(
                "This will delete the bgl file.  Note that this is permanent and there is no undo.  If you are not sure then please use the Disable function instead. Click OK to Delete the file. Cancel to change your mind.",
                "Rename File", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation))
            {
                case DialogResult.OK:
                    break;
                case DialogResult.Cancel:
                    return;
            }
            try
            {
                File.Delete(GetCurrentRecord().FullPath);
            }
            catch (Exception)
            {
                // Any failure to delete, including a locked or protected file, shows the shared
                // error and leaves the list as it is.
                DisplayFileHandlingError();
                return;
            }
            Scan();
        }

        /// <summary>
        /// Disables a file by renaming it in its own folder, so "X.bgl" becomes "X.adedis", then
        /// rescans.
        /// </summary>
        private void OnDisableFileButtonClick(object sender, EventArgs e)
        {
            switch (MessageBox.Show(
                "This will disable the bgl file by changing it's extension. You can reverse this at any time by using the Enable function.  Click OK to rename the file. Cancel to change your mind.",
                "Rename File", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation))
            {
                case DialogResult.OK:
                    break;
                case DialogResult.Cancel:
                    return;
            }
            FSSceneryInformationRecord currentRecord = GetCurrentRecord();
            string fullPath = currentRecord.FullPath;
            string path2 = Path.GetFileNameWithoutExtension(currentRecord.Filename) + ".adedis";
            string destFileName = Path.Combine(currentRecord.Folder, path2);
            try
            {
                // File.Move throws if the target name already exists, and that case also ends in
                // the error dialog.
                File.Move(fullPath, destFileName);
            }
            catch (Exception)
            {
                DisplayFileHandlingError();
                return;
            }
            Scan();
        }

        /// <summary>
        /// Reverses Disable: "X.adedis" becomes "X.bgl" in the same folder, then the list is
        /// rescanned.
        /// </summary>
        private void OnEnableFileButtonClick(object sender, EventArgs e)
        {
            switch (MessageBox.Show(
                "This will enable the file by changing it's extension back to bgl. You can disable the file again at any time by using the Disable function.  Click OK to rename the file. Cancel to change your mind.",
                "Rename File", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation))
            {
                case DialogResult.OK:
                    break;
                case DialogResult.Cancel:
                    return;
            }
            FSSceneryInformationRecord currentRecord = GetCurrentRecord();
            string fullPath = currentRecord.FullPath;
            string path2 = Path.GetFileNameWithoutExtension(currentRecord.Filename) + ".bgl";
            string destFileName = Path.Combine(currentRecord.Folder, path2);
            try
            {
                File.Move(fullPath, destFileName);
            }
            catch (Exception)
            {
                DisplayFileHandlingError();
                return;
            }
            Scan();
        }

        /// <summary>
        /// Merges the scanned files into the open scenery. The steps run in order: confirm, open
        /// the stock airport, strip display-only content, merge each eligible file, save the object
        /// list, then raise LoadAllCompleted.
        /// </summary>
        private void OnLoadAllButtonClick(object sender, EventArgs e)
        {
            if (MessageBox.Show(
                "This will close any open project and then load the files listed in the order in which they load in FS.  It will try and create a picture matching what is seen in FS with this set of files and priorities.  Click OK to Proceed or Cancel if you do not want to do this now.",
                "Load All Files", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk) == DialogResult.Cancel)
                return;
            // Raises OpenStockAirport first so the files below are applied on top of it. This does
            // nothing if the ident is not a stock airport or nobody is subscribed; Load All stops
            // when the user cancels there and keeps the open project.
            if (!LoadStockAirport())
                return;
            services.StripDisplayOnlySceneryFile();
            services.StripDisplayOnlyAirport();
            int num = controller.MatchingFiles().Count;
            // Walks the list from last to first, so the row at the top of the grid is merged last.
            for (int index = num - 1; index >= 0; --index)
            {
                FSSceneryInformationRecord record = controller.MatchingFiles()[index];
                LoadNonStockFile(record);
            }
            DatHelper.SaveSyritiaObjectList();
            if (LoadAllCompleted != null)
                LoadAllCompleted(true);
        }

        private void LoadNonStockFileItems()
        {
        }

        /// <summary>
        /// A file is merged only if it is not layer 1, not stock, enabled, marked for Load All and
        /// in an active layer; failing any one of these skips it.
        /// </summary>
        private void LoadNonStockFile(FSSceneryInformationRecord record)
        {
            if (record.Layer == 1)
                return;
            if (record.IsStock)
                return;
            if (!record.Enabled)
                return;
            if (!record.IncludeInLoadAll)
                return;
            if (!record.LayerIsActive)
                return;
            ProcessNonStockFile(record);
        }

        private void ProcessPreLoadFile(FSSceneryInformationRecord record)
        {
        }

        /// <summary>
        /// Reads one file and applies its exclusion rectangles and the matching airport's delete
        /// record, then merges the whole file within the Load All radius.
        /// </summary>
        private void ProcessNonStockFile(FSSceneryInformationRecord record)
        {
            services.StripDisplayOnlyAirport();
            // An airport with a different ICAO in the file has its delete record left alone; the
            // file's other items are still read and merged.
            updaterFile = new WelnoVex.Flightsim.Scenery.SceneryFile.SceneryFile(record.FullPath, FileType.Bgl);
            updaterFile.Decompile(DecompileType.NoIncludes);
            foreach (SceneryBase sceneryBase in updaterFile.Items)
            {
                switch (sceneryBase.Type)
                {
                    case SceneryObjectType.ExclusionRectangle:
                        // Exclusions are applied at once, so they only remove objects that were
                        // merged before this file.
                        ProcessExclusionRectangle((ExclusionRectangle) sceneryBase);
                        break;
                    case SceneryObjectType.Airport:
                        Airport airport = (Airport) sceneryBase;
                        if (airport.ICAO.ToUpper() != controller.Filter.ScanIdent.ToUpper())
                            break;
                        services.ProcessAirportDeleteRecord(airport);
                        break;
                }
            }
            // The radius is passed in whatever unit the control shows, as set up in Initialize.
            services.UpdateCombinedSceneryFile(updaterFile, (double) loadAllRadius.Value);
        }

        private void ProcessSceneryObject(SceneryBase sceneryObject)
        {
        }

        /// <summary>
        /// Removes every object the rectangle excludes from the open scenery file, and from
        /// scenery-file children of the current airport.
        /// </summary>
        private void ProcessExclusionRectangle(ExclusionRectangle exclude)
        {
            int num = FSEnvironment.SceneryFile.Items.Count - 1;
            // Walking backwards keeps RemoveAt from shifting items that are still to be checked:
            // removing index 3 of 0..4 leaves 0..2 where they were.
            for (int index = num; index >= 0; --index)
            {
                SceneryBase excludedObject = FSEnvironment.SceneryFile.Items[index];
                if (exclude.Excludes(excludedObject))
                    FSEnvironment.SceneryFile.Items.RemoveAt(index);
            }
            // Only one level is checked: the direct items of each scenery-file child, not anything
            // nested deeper.
            foreach (SceneryBase sceneryBase in FSEnvironment.CurrentAirport.Items)
            {
                if (sceneryBase.Type == SceneryObjectType.SceneryFile)
                {
                    num = sceneryBase.Items.Count - 1;
                    for (int index = num; index >= 0; --index)
                    {
                        SceneryBase excludedObject = sceneryBase.Items[index];
                        if (exclude.Excludes(excludedObject))
                            sceneryBase.Items.RemoveAt(index);
                    }
                }
            }
        }

        /// <summary>
        /// Returns false only when a subscriber cancels; a non-stock ident or no subscriber lets
        /// Load All go on.
        /// </summary>
        private bool LoadStockAirport()
        {
            string ident = identToFind.Text.ToUpper();
            if (!FSGlobal.StockAirportList.ContainsKey(ident))
                return true;
            if (OpenStockAirport != null)
            {
                AirportSelectedEventArgs e = new AirportSelectedEventArgs();
                e.NameRecord = FSGlobal.StockAirportList[ident];
                OpenStockAirport(e);
                return !e.Cancel;
            }
            return true;
        }

        /// <summary>
        /// Passes the selected file's path to the OpenBglFile subscriber; with no selection or no
        /// subscriber, nothing happens.
        /// </summary>
        private void OnOpenButtonClick(object sender, EventArgs e)
        {
            if (resultsListView.SelectedIndices.Count == 0)
                return;
            FSSceneryInformationRecord tag =
                (FSSceneryInformationRecord) resultsListView.SelectedItems[0].Tag;
            if (OpenBglFile == null)
                return;
            OpenBglFile(tag.FullPath);
        }

        /// <summary>
        /// Toggles the form between a 40-pixel strip and 460 pixels. Any height over 100 counts as
        /// expanded, and image 6 or 7 from the shared image list shows the state.
        /// </summary>
        private void OnRollupButtonClick(object sender, EventArgs e)
        {
            if (Height > 100)
            {
                Height = 40;
                rollupButton.ImageIndex = 7;
            }
            else
            {
                Height = 460;
                rollupButton.ImageIndex = 6;
            }
        }

        /// <summary>
        /// Sets the selected record's Include in Load All flag from the checkbox, then redraws at
        /// the same row so the Load All column shows the change.
        /// </summary>
        private void OnIncludeInLoadAllCheckedChanged(object sender, EventArgs e)
        {
            // Changes made by SetDisplayOptions happen while loading is true and are ignored here,
            // so they don't write back or redraw.
            if (loading || resultsListView.SelectedItems.Count == 0)
                return;
            FSSceneryInformationRecord currentRecord = GetCurrentRecord();
            currentRecord.IncludeInLoadAll = includeInLoadAll.Checked;
            DisplayResults(resultsListView.SelectedIndices[0]);
            resultsListView.Focus();
        }

        /// <summary>
        /// Saved only when an ident has been entered, as with the other option checkboxes.
        /// </summary>
        private void OnIncludeSceneryObjectFilesCheckedChanged(object sender, EventArgs e)
        {
            if (identToFind.Text == string.Empty)
                return;
            G.Settings.SetValue("SCANNER", "IncludeSOFiles", (object) includeSceneryObjectFiles.Checked);
        }

        private void OnScanButtonClick(object sender, EventArgs e)
        {
            Scan();
        }

        /// <summary>
        /// Renames the selected file to the text in the name box plus ".bgl", in the same folder,
        /// then rescans.
        /// </summary>
        private void OnRenameFileButtonClick(object sender, EventArgs e)
        {
            switch (MessageBox.Show(
                "This will rename the bgl file to the new name in the text box.  Note that there is no undo.  If you don't like the result of the name change then you can change it back.  Also remember that if you do change the name and compile the original project again you will not over write the existing bgl file and will get a duplicate.  Click OK to rename the file. Cancel to change your mind.",
                "Rename File", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation))
            {
                case DialogResult.OK:
                    break;
                case DialogResult.Cancel:
                    return;
            }
            FSSceneryInformationRecord currentRecord = GetCurrentRecord();
            string fullPath = currentRecord.FullPath;
            string destFileName = Path.Combine(currentRecord.Folder, name.Text + ".bgl");
            try
            {
                File.Move(fullPath, destFileName);
            }
            catch (Exception)
            {
                DisplayFileHandlingError();
                return;
            }
            Scan();
        }

        /// <summary>
        /// Acts only when exactly one row is selected, and holds loading true so that
        /// SetDisplayOptions setting the checkbox doesn't fire its handler's work.
        /// </summary>
        private void OnResultsListViewSelectedIndexChanged(object sender, EventArgs e)
        {
            loading = true;
            if (resultsListView.SelectedItems.Count != 1)
            {
                loading = false;
            }
            else
            {
                SetDisplayOptions();
                loading = false;
            }
        }

        /// <summary>
        /// Any key in the name box switches to rename mode: Open, Delete and Disable go off and
        /// Rename comes on. Escape resets the name and buttons through SetDisplayOptions.
        /// </summary>
        private void OnNameKeyDown(object sender, KeyEventArgs e)
        {
            openButton.Enabled = false;
            deleteFileButton.Enabled = false;
            disableFileButton.Enabled = false;
            renameFileButton.Enabled = true;
            if (e.KeyCode != Keys.Escape)
                return;
            SetDisplayOptions();
        }

        /// <summary>
        /// Shared failure dialog for the delete, rename, disable and enable operations.
        /// </summary>
        public void DisplayFileHandlingError()
        {
            int num = (int) MessageBox.Show(
                "SYRITIA was not able to complete this operation.  It may be because the folder involved is under User Access Control (UAC) and this has stopped the changes being made.   If you do have FSX Scenery folders that are under UAC you may want to move them.",
                "File Operation Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        /// <summary>
        /// Passes the form's closing on to the Closing subscribers, if there are any.
        /// </summary>
        public void OnFormClosing(object sender, FormClosingEventArgs e)
        {
            if (Closing == null)
                return;
            Closing();
        }
    }
}
