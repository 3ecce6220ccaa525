using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Kjs.AppLife.Update.Controller;

namespace WelnoVex.AirportDesignEditor
{
    partial class FilePriorityAnalyzerGUI
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components = (IContainer) null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
                this.components.Dispose();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof (FilePriorityAnalyzerGUI));
            this.scanButton = new System.Windows.Forms.Button();
            this.identToFind = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.resultsListView = new System.Windows.Forms.ListView();
            this.Layer = new System.Windows.Forms.ColumnHeader();
            this.ActiveLayer = new System.Windows.Forms.ColumnHeader();
            this.Folder = new System.Windows.Forms.ColumnHeader();
            this.FileName = new System.Windows.Forms.ColumnHeader();
            this.Enabled = new System.Windows.Forms.ColumnHeader();
            this.IsStock = new System.Windows.Forms.ColumnHeader();
            this.ContainsAirport = new System.Windows.Forms.ColumnHeader();
            this.InLoadAll = new System.Windows.Forms.ColumnHeader();
            this.resultsImageList = new System.Windows.Forms.ImageList(this.components);
            this.includeInActiveSceneryAreas = new System.Windows.Forms.CheckBox();
            this.appLifeUdateController = new UpdateController(this.components);
            this.updateNotifyIconDisplay1 = new UpdateNotifyIconDisplay(this.components);
            this.includePreLoadFiles = new System.Windows.Forms.CheckBox();
            this.closeButton = new System.Windows.Forms.Button();
            this.scanProgressBar = new System.Windows.Forms.ProgressBar();
            this.openButton = new System.Windows.Forms.Button();
            this.deleteFileButton = new System.Windows.Forms.Button();
            this.includeStockFolders = new System.Windows.Forms.CheckBox();
            this.disableFileButton = new System.Windows.Forms.Button();
            this.renameFileButton = new System.Windows.Forms.Button();
            this.enableFileButton = new System.Windows.Forms.Button();
            this.name = new System.Windows.Forms.TextBox();
            this.rollupButton = new System.Windows.Forms.Button();
            this.includeSceneryObjectFiles = new System.Windows.Forms.CheckBox();
            this.loadAllButton = new System.Windows.Forms.Button();
            this.includeInLoadAll = new System.Windows.Forms.CheckBox();
            this.loadAllRadius = new System.Windows.Forms.NumericUpDown();
            this.loadAllRadiusUnits = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize) this.updateNotifyIconDisplay1).BeginInit();
            ((System.ComponentModel.ISupportInitialize) this.loadAllRadius).BeginInit();
            this.SuspendLayout();
            this.scanButton.Location = new System.Drawing.Point(112, 61);
            this.scanButton.Margin = new System.Windows.Forms.Padding(4);
            this.scanButton.Name = "scanButton";
            this.scanButton.Size = new System.Drawing.Size(80, 28);
            this.scanButton.TabIndex = 3;
            this.scanButton.Text = "Scan";
            this.scanButton.UseVisualStyleBackColor = true;
            this.scanButton.Click += new System.EventHandler(this.OnScanButtonClick);
            this.identToFind.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.identToFind.Location = new System.Drawing.Point(112, 23);
            this.identToFind.Margin = new System.Windows.Forms.Padding(4);
            this.identToFind.Name = "identToFind";
            this.identToFind.Size = new System.Drawing.Size(83, 22);
            this.identToFind.TabIndex = 5;
            this.identToFind.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.identToFind.KeyDown += new System.Windows.Forms.KeyEventHandler(this.OnIdentToFindKeyDown);
            this.label1.Location = new System.Drawing.Point(13, 20);
            this.label1.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(96, 28);
            this.label1.TabIndex = 6;
            this.label1.Text = "Ident To Find";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.resultsListView.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.resultsListView.Columns.AddRange(new ColumnHeader[8]
            {
                this.Layer,
                this.ActiveLayer,
                this.Folder,
                this.FileName,
                this.Enabled,
                this.IsStock,
                this.ContainsAirport,
                this.InLoadAll
            });
            this.resultsListView.FullRowSelect = true;
            this.resultsListView.GridLines = true;
            this.resultsListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.resultsListView.HideSelection = false;
            this.resultsListView.Location = new System.Drawing.Point(12, 96);
            this.resultsListView.Margin = new System.Windows.Forms.Padding(4);
            this.resultsListView.MultiSelect = false;
            this.resultsListView.Name = "resultsListView";
            this.resultsListView.ShowGroups = false;
            this.resultsListView.ShowItemToolTips = true;
            this.resultsListView.Size = new System.Drawing.Size(1015, 330);
            this.resultsListView.SmallImageList = this.resultsImageList;
            this.resultsListView.TabIndex = 20;
            this.resultsListView.UseCompatibleStateImageBehavior = false;
            this.resultsListView.View = System.Windows.Forms.View.Details;
            this.resultsListView.SelectedIndexChanged += new System.EventHandler(this.OnResultsListViewSelectedIndexChanged);
            this.Layer.Text = "Layer";
            this.Layer.Width = 65;
            this.ActiveLayer.Text = "Active";
            this.ActiveLayer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.Folder.Text = "Folder";
            this.Folder.Width = 360;
            this.FileName.Text = "FileName";
            this.FileName.Width = 211;
            this.Enabled.Text = "Enabled";
            this.Enabled.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.Enabled.Width = 55;
            this.IsStock.Text = "Stock";
            this.IsStock.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.IsStock.Width = 55;
            this.ContainsAirport.Text = "Apt";
            this.ContainsAirport.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.ContainsAirport.Width = 55;
            this.InLoadAll.Text = "Load All";
            this.resultsImageList.ImageStream = (System.Windows.Forms.ImageListStreamer) resources.GetObject("resultsImageList.ImageStream");
            this.resultsImageList.TransparentColor = System.Drawing.Color.Transparent;
            this.resultsImageList.Images.SetKeyName(0, "folder-closed_16.png");
            this.resultsImageList.Images.SetKeyName(1, "folder-open_16.png");
            this.resultsImageList.Images.SetKeyName(2, "QS4.dll_292.ico");
            this.resultsImageList.Images.SetKeyName(3, "iecv.exe_116.ico");
            this.resultsImageList.Images.SetKeyName(4, "iecv.exe_117.ico");
            this.resultsImageList.Images.SetKeyName(5, "IcoC1C.ico");
            this.resultsImageList.Images.SetKeyName(6, "Ico7FA.ico");
            this.resultsImageList.Images.SetKeyName(7, "Ico7FB.ico");
            this.includeInActiveSceneryAreas.AutoSize = true;
            this.includeInActiveSceneryAreas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.includeInActiveSceneryAreas.Location = new System.Drawing.Point(404, 24);
            this.includeInActiveSceneryAreas.Margin = new System.Windows.Forms.Padding(4);
            this.includeInActiveSceneryAreas.Name = "includeInActiveSceneryAreas";
            this.includeInActiveSceneryAreas.Size = new System.Drawing.Size(224, 21);
            this.includeInActiveSceneryAreas.TabIndex = 24;
            this.includeInActiveSceneryAreas.Text = "Include Inactive Scenery Areas";
            this.includeInActiveSceneryAreas.UseVisualStyleBackColor = true;
            this.includeInActiveSceneryAreas.CheckedChanged += new System.EventHandler(this.OnShowOnlyActiveSceneryAreasCheckedChanged);
            this.appLifeUdateController.ApplicationId = new System.Guid("00000000-0000-0000-0000-000000000000");
            this.appLifeUdateController.BypassProxyOnLocal = true;
            this.appLifeUdateController.PublicKeyToken = resources.GetString("appLifeUdateController.PublicKeyToken");
            this.appLifeUdateController.UpdateLocation = "http://updates.example/updates/sas/";
            this.appLifeUdateController.UseHostAssemblyVersion = true;
            this.updateNotifyIconDisplay1.ApplicationName = "";
            this.updateNotifyIconDisplay1.NoUpdateCustomText = (string) null;
            this.updateNotifyIconDisplay1.NoUpdateIcon = (Icon) resources.GetObject("updateNotifyIconDisplay1.NoUpdateIcon");
            this.updateNotifyIconDisplay1.NoUpdateImageLarge = (Image) resources.GetObject("updateNotifyIconDisplay1.NoUpdateImageLarge");
            this.updateNotifyIconDisplay1.ReadyToApplyCustomText = (string) null;
            this.updateNotifyIconDisplay1.ReadyToApplyIcon = (Icon) resources.GetObject("updateNotifyIconDisplay1.ReadyToApplyIcon");
            this.updateNotifyIconDisplay1.ReadyToApplyImageLarge = (Image) resources.GetObject("updateNotifyIconDisplay1.ReadyToApplyImageLarge");
            this.updateNotifyIconDisplay1.SummaryCustomText = (string) null;
            this.updateNotifyIconDisplay1.UpdateController = this.appLifeUdateController;
            this.includePreLoadFiles.AutoSize = true;
            this.includePreLoadFiles.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.includePreLoadFiles.Location = new System.Drawing.Point(204, 24);
            this.includePreLoadFiles.Margin = new System.Windows.Forms.Padding(4);
            this.includePreLoadFiles.Name = "includePreLoadFiles";
            this.includePreLoadFiles.Size = new System.Drawing.Size(166, 21);
            this.includePreLoadFiles.TabIndex = 28;
            this.includePreLoadFiles.Text = "Include Pre-load Files";
            this.includePreLoadFiles.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.includePreLoadFiles.UseVisualStyleBackColor = true;
            this.includePreLoadFiles.CheckedChanged += new System.EventHandler(this.OnIgnorePreLoadFilesCheckedChanged);
            this.closeButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.closeButton.Location = new System.Drawing.Point(947, 438);
            this.closeButton.Name = "closeButton";
            this.closeButton.Size = new System.Drawing.Size(80, 28);
            this.closeButton.TabIndex = 29;
            this.closeButton.Text = "Close";
            this.closeButton.UseVisualStyleBackColor = true;
            this.closeButton.Click += new System.EventHandler(this.OnCloseButtonClick);
            this.scanProgressBar.Location = new System.Drawing.Point(199, 68);
            this.scanProgressBar.Name = "scanProgressBar";
            this.scanProgressBar.Size = new System.Drawing.Size(234, 15);
            this.scanProgressBar.TabIndex = 30;
            this.openButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.openButton.Location = new System.Drawing.Point(18, 438);
            this.openButton.Name = "openButton";
            this.openButton.Size = new System.Drawing.Size(80, 28);
            this.openButton.TabIndex = 31;
            this.openButton.Text = "Open";
            this.openButton.UseVisualStyleBackColor = true;
            this.openButton.Click += new System.EventHandler(this.OnOpenButtonClick);
            this.deleteFileButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.deleteFileButton.Location = new System.Drawing.Point(853, 438);
            this.deleteFileButton.Name = "deleteFileButton";
            this.deleteFileButton.Size = new System.Drawing.Size(80, 28);
            this.deleteFileButton.TabIndex = 32;
            this.deleteFileButton.Text = "Delete";
            this.deleteFileButton.UseVisualStyleBackColor = true;
            this.deleteFileButton.Click += new System.EventHandler(this.OnDeleteButtonClick);
            this.includeStockFolders.AutoSize = true;
            this.includeStockFolders.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.includeStockFolders.Location = new System.Drawing.Point(662, 24);
            this.includeStockFolders.Margin = new System.Windows.Forms.Padding(4);
            this.includeStockFolders.Name = "includeStockFolders";
            this.includeStockFolders.Size = new System.Drawing.Size(147, 21);
            this.includeStockFolders.TabIndex = 33;
            this.includeStockFolders.Text = "Include Stock Files";
            this.includeStockFolders.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.includeStockFolders.UseVisualStyleBackColor = true;
            this.includeStockFolders.CheckedChanged += new System.EventHandler(this.OnIncludeStockFilesCheckedChanged);
            this.disableFileButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.disableFileButton.Location = new System.Drawing.Point(665, 438);
            this.disableFileButton.Name = "disableFileButton";
            this.disableFileButton.Size = new System.Drawing.Size(80, 28);
            this.disableFileButton.TabIndex = 34;
            this.disableFileButton.Text = "Disable";
            this.disableFileButton.UseVisualStyleBackColor = true;
            this.disableFileButton.Click += new System.EventHandler(this.OnDisableFileButtonClick);
            this.renameFileButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.renameFileButton.Location = new System.Drawing.Point(381, 438);
            this.renameFileButton.Name = "renameFileButton";
            this.renameFileButton.Size = new System.Drawing.Size(80, 28);
            this.renameFileButton.TabIndex = 35;
            this.renameFileButton.Text = "Rename";
            this.renameFileButton.UseVisualStyleBackColor = true;
            this.renameFileButton.Click += new System.EventHandler(this.OnRenameFileButtonClick);
            this.enableFileButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.enableFileButton.Location = new System.Drawing.Point(759, 438);
            this.enableFileButton.Name = "enableFileButton";
            this.enableFileButton.Size = new System.Drawing.Size(80, 28);
            this.enableFileButton.TabIndex = 36;
            this.enableFileButton.Text = "Enable";
            this.enableFileButton.UseCompatibleTextRendering = true;
            this.enableFileButton.UseVisualStyleBackColor = true;
            this.enableFileButton.Click += new System.EventHandler(this.OnEnableFileButtonClick);
            this.name.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.name.Location = new System.Drawing.Point(106, 441);
            this.name.Name = "name";
            this.name.Size = new System.Drawing.Size(269, 22);
            this.name.TabIndex = 37;
            this.name.KeyDown += new System.Windows.Forms.KeyEventHandler(this.OnNameKeyDown);
            this.rollupButton.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.rollupButton.ImageIndex = 6;
            this.rollupButton.ImageList = this.resultsImageList;
            this.rollupButton.Location = new System.Drawing.Point(1003, 3);
            this.rollupButton.Name = "rollupButton";
            this.rollupButton.Size = new System.Drawing.Size(20, 20);
            this.rollupButton.TabIndex = 38;
            this.rollupButton.UseVisualStyleBackColor = true;
            this.rollupButton.Click += new System.EventHandler(this.OnRollupButtonClick);
            this.includeSceneryObjectFiles.AutoSize = true;
            this.includeSceneryObjectFiles.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.includeSceneryObjectFiles.Location = new System.Drawing.Point(843, 24);
            this.includeSceneryObjectFiles.Margin = new System.Windows.Forms.Padding(4);
            this.includeSceneryObjectFiles.Name = "includeSceneryObjectFiles";
            this.includeSceneryObjectFiles.Size = new System.Drawing.Size(183, 21);
            this.includeSceneryObjectFiles.TabIndex = 39;
            this.includeSceneryObjectFiles.Text = "Include Scenery Objects";
            this.includeSceneryObjectFiles.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.includeSceneryObjectFiles.UseVisualStyleBackColor = true;
            this.includeSceneryObjectFiles.CheckedChanged += new System.EventHandler(this.OnIncludeSceneryObjectFilesCheckedChanged);
            this.loadAllButton.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.loadAllButton.Location = new System.Drawing.Point(943, 61);
            this.loadAllButton.Name = "loadAllButton";
            this.loadAllButton.Size = new System.Drawing.Size(80, 28);
            this.loadAllButton.TabIndex = 40;
            this.loadAllButton.Text = "Load All";
            this.loadAllButton.UseVisualStyleBackColor = true;
            this.loadAllButton.Click += new System.EventHandler(this.OnLoadAllButtonClick);
            this.includeInLoadAll.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.includeInLoadAll.AutoSize = true;
            this.includeInLoadAll.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.includeInLoadAll.Location = new System.Drawing.Point(788, 65);
            this.includeInLoadAll.Name = "includeInLoadAll";
            this.includeInLoadAll.Size = new System.Drawing.Size(145, 21);
            this.includeInLoadAll.TabIndex = 41;
            this.includeInLoadAll.Text = "Include in Load All";
            this.includeInLoadAll.UseVisualStyleBackColor = true;
            this.includeInLoadAll.CheckedChanged += new System.EventHandler(this.OnIncludeInLoadAllCheckedChanged);
            this.loadAllRadius.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.loadAllRadius.Location = new System.Drawing.Point(611, 64);
            this.loadAllRadius.Maximum = new Decimal(new int[4]
            {
                100000,
                0,
                0,
                0
            });
            this.loadAllRadius.Name = "loadAllRadius";
            this.loadAllRadius.Size = new System.Drawing.Size(120, 22);
            this.loadAllRadius.TabIndex = 42;
            this.loadAllRadius.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.loadAllRadiusUnits.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.loadAllRadiusUnits.Location = new System.Drawing.Point(737, 64);
            this.loadAllRadiusUnits.Name = "loadAllRadiusUnits";
            this.loadAllRadiusUnits.Size = new System.Drawing.Size(45, 23);
            this.loadAllRadiusUnits.TabIndex = 43;
            this.loadAllRadiusUnits.Text = "units";
            this.loadAllRadiusUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.label2.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.label2.Location = new System.Drawing.Point(482, 63);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(124, 23);
            this.label2.TabIndex = 44;
            this.label2.Text = "Load All Radius";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.AutoScaleDimensions = new System.Drawing.SizeF(8f, 16f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1048, 482);
            this.Controls.Add((System.Windows.Forms.Control) this.label2);
            this.Controls.Add((System.Windows.Forms.Control) this.loadAllRadiusUnits);
            this.Controls.Add((System.Windows.Forms.Control) this.loadAllRadius);
            this.Controls.Add((System.Windows.Forms.Control) this.includeInLoadAll);
            this.Controls.Add((System.Windows.Forms.Control) this.loadAllButton);
            this.Controls.Add((System.Windows.Forms.Control) this.includeSceneryObjectFiles);
            this.Controls.Add((System.Windows.Forms.Control) this.rollupButton);
            this.Controls.Add((System.Windows.Forms.Control) this.name);
            this.Controls.Add((System.Windows.Forms.Control) this.enableFileButton);
            this.Controls.Add((System.Windows.Forms.Control) this.renameFileButton);
            this.Controls.Add((System.Windows.Forms.Control) this.disableFileButton);
            this.Controls.Add((System.Windows.Forms.Control) this.includeStockFolders);
            this.Controls.Add((System.Windows.Forms.Control) this.deleteFileButton);
            this.Controls.Add((System.Windows.Forms.Control) this.openButton);
            this.Controls.Add((System.Windows.Forms.Control) this.scanProgressBar);
            this.Controls.Add((System.Windows.Forms.Control) this.closeButton);
            this.Controls.Add((System.Windows.Forms.Control) this.includePreLoadFiles);
            this.Controls.Add((System.Windows.Forms.Control) this.includeInActiveSceneryAreas);
            this.Controls.Add((System.Windows.Forms.Control) this.resultsListView);
            this.Controls.Add((System.Windows.Forms.Control) this.label1);
            this.Controls.Add((System.Windows.Forms.Control) this.identToFind);
            this.Controls.Add((System.Windows.Forms.Control) this.scanButton);
            this.FormBorderStyle = FormBorderStyle.Fixed3D;
            this.Margin = new System.Windows.Forms.Padding(4);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FilePriorityAnalyzerGUI";
            this.Text = "File Priority Analyzer";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.OnFormClosing);
            ((System.ComponentModel.ISupportInitialize) this.updateNotifyIconDisplay1).EndInit();
            ((System.ComponentModel.ISupportInitialize) this.loadAllRadius).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }



        #endregion

        private WelnoVex.Flightsim.Scenery.SceneryFile.SceneryFile updaterFile = new WelnoVex.Flightsim.Scenery.SceneryFile.SceneryFile();
        private Button scanButton;
        private TextBox identToFind;
        private Label label1;
        private ListView resultsListView;
        private ColumnHeader Layer;
        private ColumnHeader ActiveLayer;
        private ColumnHeader Folder;
        private ImageList resultsImageList;
        private CheckBox includeInActiveSceneryAreas;
        private UpdateController appLifeUdateController;
        private UpdateNotifyIconDisplay updateNotifyIconDisplay1;
        private CheckBox includePreLoadFiles;
        private Button closeButton;
        private ProgressBar scanProgressBar;
        private Button openButton;
        private Button deleteFileButton;
        private CheckBox includeStockFolders;
        private Button disableFileButton;
        private Button renameFileButton;
        private Button enableFileButton;
        private ColumnHeader FileName;
        private ColumnHeader Enabled;
        private TextBox name;
        private ColumnHeader IsStock;
        private Label label2;
        private Button rollupButton;
        private CheckBox includeSceneryObjectFiles;
        private ColumnHeader ContainsAirport;
        private NumericUpDown loadAllRadius;
        private Label loadAllRadiusUnits;
        private Button loadAllButton;
        private CheckBox includeInLoadAll;
        private ColumnHeader InLoadAll;
    }
}
