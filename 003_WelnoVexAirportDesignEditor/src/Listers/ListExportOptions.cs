/*
 * Lets the user pick an export format and two column options for an ObjectListView, then writes
 * the exported text to a file. The constructor builds the controls and then restores the last
 * options from the LISTEXPORT settings section. Checking a radio button fires its CheckedChanged
 * handler, which is the only thing that sets currentExportFormat. On Export, that format picks
 * both the save dialog filter and the extension forced onto the chosen path, and the options are
 * saved back before writing.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using BrightIdeasSoftware;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor.Listers {
    public class ListExportOptions : Form {
        private readonly ObjectListView olv;
        private string filePath;
        private bool loading;
        private OLVExporter.ExportFormat currentExportFormat;
        private Button exportButton;
        private Button cancelButton;
        private GroupBox formatGroupBox;
        private RadioButton htmlFormat;
        private RadioButton csvFormat;
        private RadioButton tsvFormat;
        private RadioButton csvqFormat;
        private CheckBox includeHiddenColumns;
        private CheckBox includeColumnHeaders;
        private GroupBox optionsGroupBox;
        private IContainer components = null;

        public ListExportOptions(ObjectListView pOlv) {
            InitializeComponent();
            olv = pOlv;
            // This must run after InitializeComponent: the Checked assignments only reach
            // currentExportFormat through the handlers wired there.
            InitializeSettings();
            }

        private void InitializeSettings()
            {
            
            // The saved values are used when present; otherwise headers default to included and
            // hidden columns to excluded.
            includeColumnHeaders.Checked = G.Settings.GetValue("LISTEXPORT", "IncludeColumnHeaders", true);
            includeHiddenColumns.Checked = G.Settings.GetValue("LISTEXPORT", "IncludeHiddenColumns", false);
            var format = U.ParseEnum<OLVExporter.ExportFormat>(G.Settings.GetValue("LISTEXPORT", "ExportFormat", "CSV"));
            // A format with no case here leaves every radio button unchecked, so
            // currentExportFormat keeps its field default.
            switch (format)
                {
                case OLVExporter.ExportFormat.CSV:
                    csvFormat.Checked = true;
                    break;
                case OLVExporter.ExportFormat.CSVQ:
                    csvqFormat.Checked = true;
                    break;
                case OLVExporter.ExportFormat.HTML:
                    htmlFormat.Checked = true;
                    break;
                case OLVExporter.ExportFormat.TabSeparated:
                    tsvFormat.Checked = true;
                    break;
                }
            }

        /// <summary>
        /// If the dialog is cancelled, the method returns before any setting is saved or any file
        /// is written.
        /// </summary>
        private void OnExportButtonClick(object sender, EventArgs e) {
            using (var saveFileDialog = new SaveFileDialog()) {
                saveFileDialog.Filter = GetFilter();
                if (saveFileDialog.ShowDialog() == DialogResult.OK) {
                    filePath = saveFileDialog.FileName;
                    }
                else {
                    return;
                    }
                }

            G.Settings.SetValue("LISTEXPORT", "IncludeHiddenColumns", includeHiddenColumns.Checked);
            G.Settings.SetValue("LISTEXPORT", "IncludeColumnHeaders", includeColumnHeaders.Checked);
            // The settings are saved before the file is written, so a later failure in the export
            // or the write still keeps them.
            G.Settings.SetValue("LISTEXPORT", "ExportFormat", currentExportFormat.ToString());

            var exporter = new OLVExporter(olv)
                {
                    IncludeColumnHeaders = includeColumnHeaders.Checked,
                    IncludeHiddenColumns = includeHiddenColumns.Checked
                    };
            // The chosen name's extension is replaced to match the format. For example, "list.txt"
            // picked while CSV is selected becomes "list.csv", and a name with no extension gains
            // one.
            GetSaveFileName();
            // WriteAllText overwrites any existing file at the final path.
            File.WriteAllText(filePath, exporter.ExportTo(currentExportFormat));

            Close();
            }

        private string GetFilter()
            {
            switch (currentExportFormat)
                {
                case OLVExporter.ExportFormat.CSV:
                case OLVExporter.ExportFormat.CSVQ:
                    return "csv files (*.csv)|*.csv";
                case OLVExporter.ExportFormat.HTML:
                    return "html files (*.html)|*.html";
                case OLVExporter.ExportFormat.TabSeparated:
                    return "text files (*.txt)|*.txt";
                // Reached for any format value other than the four listed, so every file is shown.
                default:
                    return "all files (*.*)|*.*";
                }
            }

        private void GetSaveFileName()
            {
            switch (currentExportFormat)
                {
                case OLVExporter.ExportFormat.CSV:
                case OLVExporter.ExportFormat.CSVQ:
                    filePath = Path.ChangeExtension(filePath, ".csv");
                    break;
                case OLVExporter.ExportFormat.HTML:
                    filePath = Path.ChangeExtension(filePath, ".html");
                    break;
                case OLVExporter.ExportFormat.TabSeparated:
                    filePath = Path.ChangeExtension(filePath, ".txt");
                    break;
                }
            }

        private void OnCancelButtonClick(object sender, EventArgs e) {
            Close();
            }

        /// <summary>
        /// Enter exports and Escape cancels wherever focus is. Returning true stops the key from
        /// reaching the focused control.
        /// </summary>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData) {
            if (keyData == Keys.Return) {
                exportButton.PerformClick();
                return true;
                }
            if (keyData == Keys.Escape) {
                cancelButton.PerformClick();
                return true;
                }
            return base.ProcessCmdKey(ref msg, keyData);
            }

        /// <summary>
        /// CheckedChanged fires both when this button is checked and when it is cleared, and the
        /// handler sets the format either way.
        /// </summary>
        private void OnCsvFormatCheckedChanged(object sender, EventArgs e) {
            currentExportFormat = OLVExporter.ExportFormat.CSV;
            }

        private void OnTsvFormatCheckedChanged(object sender, EventArgs e) {
            currentExportFormat = OLVExporter.ExportFormat.TabSeparated;
            }

        private void OnHtmlFormatCheckedChanged(object sender, EventArgs e) {
            currentExportFormat = OLVExporter.ExportFormat.HTML;
            }

        private void OnCsvqFormatCheckedChanged(object sender, EventArgs e) {
            currentExportFormat = OLVExporter.ExportFormat.CSVQ;
            }

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
                }
            base.Dispose(disposing);
            }

        private void InitializeComponent() {
            this.exportButton = new Button();
            this.cancelButton = new Button();
            this.formatGroupBox = new GroupBox();
            this.tsvFormat = new RadioButton();
            this.csvFormat = new RadioButton();
            this.htmlFormat = new RadioButton();
            this.csvqFormat = new RadioButton();
            this.includeHiddenColumns = new CheckBox();
            this.includeColumnHeaders = new CheckBox();
            this.optionsGroupBox = new GroupBox();
            this.formatGroupBox.SuspendLayout();
            this.optionsGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // exportButton
            // 
            this.exportButton.Location = new Point(22, 178);
            this.exportButton.Name = "exportButton";
            this.exportButton.Size = new Size(75, 25);
            this.exportButton.TabIndex = 0;
            this.exportButton.Text = "Export";
            this.exportButton.UseVisualStyleBackColor = true;
            this.exportButton.Click += new EventHandler(this.OnExportButtonClick);
            // 
            // cancelButton
            // 
            this.cancelButton.Location = new Point(370, 178);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new Size(75, 25);
            this.cancelButton.TabIndex = 1;
            this.cancelButton.Text = "Cancel";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new EventHandler(this.OnCancelButtonClick);
            // 
            // formatGroupBox
            // 
            this.formatGroupBox.Controls.Add(this.csvqFormat);
            this.formatGroupBox.Controls.Add(this.htmlFormat);
            this.formatGroupBox.Controls.Add(this.csvFormat);
            this.formatGroupBox.Controls.Add(this.tsvFormat);
            this.formatGroupBox.Location = new Point(22, 88);
            this.formatGroupBox.Name = "formatGroupBox";
            this.formatGroupBox.Size = new Size(423, 74);
            this.formatGroupBox.TabIndex = 3;
            this.formatGroupBox.TabStop = false;
            this.formatGroupBox.Text = "Format";
            // 
            // tsvFormat
            // 
            this.tsvFormat.AutoSize = true;
            this.tsvFormat.CheckAlign = ContentAlignment.MiddleRight;
            this.tsvFormat.Location = new Point(227, 21);
            this.tsvFormat.Name = "tsvFormat";
            this.tsvFormat.Size = new Size(171, 21);
            this.tsvFormat.TabIndex = 0;
            this.tsvFormat.TabStop = true;
            this.tsvFormat.Text = "Tab Separated Values";
            this.tsvFormat.UseVisualStyleBackColor = true;
            this.tsvFormat.CheckedChanged += new EventHandler(this.OnTsvFormatCheckedChanged);
            // 
            // csvFormat
            // 
            this.csvFormat.AutoSize = true;
            this.csvFormat.Location = new Point(15, 21);
            this.csvFormat.Name = "csvFormat";
            this.csvFormat.Size = new Size(193, 21);
            this.csvFormat.TabIndex = 1;
            this.csvFormat.TabStop = true;
            this.csvFormat.Text = "Comma Separated Values";
            this.csvFormat.UseVisualStyleBackColor = true;
            this.csvFormat.CheckedChanged += new EventHandler(this.OnCsvFormatCheckedChanged);
            // 
            // htmlFormat
            // 
            this.htmlFormat.AutoSize = true;
            this.htmlFormat.CheckAlign = ContentAlignment.MiddleRight;
            this.htmlFormat.Location = new Point(331, 45);
            this.htmlFormat.Name = "htmlFormat";
            this.htmlFormat.Size = new Size(67, 21);
            this.htmlFormat.TabIndex = 2;
            this.htmlFormat.TabStop = true;
            this.htmlFormat.Text = "HTML";
            this.htmlFormat.UseVisualStyleBackColor = true;
            this.htmlFormat.CheckedChanged += new EventHandler(this.OnHtmlFormatCheckedChanged);
            // 
            // csvqFormat
            // 
            this.csvqFormat.AutoSize = true;
            this.csvqFormat.Location = new Point(15, 45);
            this.csvqFormat.Name = "csvqFormat";
            this.csvqFormat.Size = new Size(244, 21);
            this.csvqFormat.TabIndex = 3;
            this.csvqFormat.TabStop = true;
            this.csvqFormat.Text = "Comma Separated Values Quoted";
            this.csvqFormat.UseVisualStyleBackColor = true;
            this.csvqFormat.CheckedChanged += new EventHandler(this.OnCsvqFormatCheckedChanged);
            // 
            // includeHiddenColumns
            // 
            this.includeHiddenColumns.AutoSize = true;
            this.includeHiddenColumns.Location = new Point(15, 27);
            this.includeHiddenColumns.Name = "includeHiddenColumns";
            this.includeHiddenColumns.Size = new Size(182, 21);
            this.includeHiddenColumns.TabIndex = 0;
            this.includeHiddenColumns.Text = "Include Hidden Columns";
            this.includeHiddenColumns.UseVisualStyleBackColor = true;
            // 
            // includeColumnHeaders
            // 
            this.includeColumnHeaders.AutoSize = true;
            this.includeColumnHeaders.Location = new Point(214, 27);
            this.includeColumnHeaders.Name = "includeColumnHeaders";
            this.includeColumnHeaders.Size = new Size(184, 21);
            this.includeColumnHeaders.TabIndex = 1;
            this.includeColumnHeaders.Text = "Include Column Headers";
            this.includeColumnHeaders.UseVisualStyleBackColor = true;
            // 
            // optionsGroupBox
            // 
            this.optionsGroupBox.Controls.Add(this.includeColumnHeaders);
            this.optionsGroupBox.Controls.Add(this.includeHiddenColumns);
            this.optionsGroupBox.Location = new Point(22, 17);
            this.optionsGroupBox.Name = "optionsGroupBox";
            this.optionsGroupBox.Size = new Size(423, 62);
            this.optionsGroupBox.TabIndex = 2;
            this.optionsGroupBox.TabStop = false;
            this.optionsGroupBox.Text = "Options";
            // 
            // ListExportOptions
            // 
            this.AutoScaleDimensions = new SizeF(8F, 16F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(457, 219);
            this.Controls.Add(this.formatGroupBox);
            this.Controls.Add(this.optionsGroupBox);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.exportButton);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ListExportOptions";
            this.Text = "Export Options";
            this.formatGroupBox.ResumeLayout(false);
            this.formatGroupBox.PerformLayout();
            this.optionsGroupBox.ResumeLayout(false);
            this.optionsGroupBox.PerformLayout();
            this.ResumeLayout(false);
            }
        }
}
