/*
 * Shows the issue checks that are both active and user-editable, lets the user pick the severity
 * check level, and saves the result. The constructor fills the shared IssueEditorUtil.Issues list
 * from FSUtil.IssueCatalog and binds it to the list view. When the done button is clicked, the
 * chosen level goes to SceneryValidator and the settings, each catalog record refreshes its active
 * status, and the whole catalog is written back to its file.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

using ComponentFactory.Krypton.Toolkit;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.IssueHandling;
using WelnoVex.Flightsim.Types;

using BrightIdeasSoftware;

namespace WelnoVex.AirportDesignEditor.IssueDataEditor
{
    public static class IssueEditorUtil
    {
        /// <summary>
        /// Rebuilt each time the form is constructed.
        /// </summary>
        public static List<FSIssueRecord> Issues;
        public static string IssueDataFilename = $"{Application.StartupPath}\\issueData.dat";
    }

    public partial class IssueDataEditorForm : KryptonForm
    {
        public IssueDataEditorForm()
        {
            InitializeComponent();
            
            IssueEditorUtil.Issues = new List<FSIssueRecord>();
            foreach(var issue in FSUtil.IssueCatalog)
            {
                var record = issue.Value;
                if (record.UserEditable && record.Active) IssueEditorUtil.Issues.Add(issue.Value);
            }

            issueListView.SetObjects(IssueEditorUtil.Issues);

            issueLevel.Items.AddRange(Enum.GetNames(typeof(FSIssueSeverity)));
            // Remove the "None" severity level from the combo box.
            issueLevel.Items.Remove("None");
            // Cells can be edited by double-click only when G.ProKeyActive is set; otherwise the
            // list is read-only, which overrides the designer's single-click setting.
            issueListView.CellEditActivation = G.ProKeyActive ? ObjectListView.CellEditActivateMode.DoubleClick : ObjectListView.CellEditActivateMode.None;
            // This must come after the items are added so that the current level's name can be
            // matched.
            issueLevel.SelectedItem = SceneryValidator.SeverityCheckLevel.ToString();
        }

        #region control methods

        private void onCancelButtonClick(object sender, EventArgs e)
        {
            SceneryValidator.SeverityCheckLevel = (FSIssueSeverity)Enum.Parse(typeof(FSIssueSeverity), issueLevel.SelectedItem.ToString());
            G.Settings.SetValue("ISSUES", "IssueLevel", (int)SceneryValidator.SeverityCheckLevel);
            // Every catalog record, not only the ones shown, re-evaluates its active status after
            // the level change.
            foreach (var issue in FSUtil.IssueCatalog) issue.Value.SetActiveStatus();
            saveCatalog();

            Close();
        }

        private void saveCatalog()
        {
            // The previous catalog file becomes a .bak copy, replacing any older backup, before
            // the new file is written.
            if (File.Exists(FSUtil.IssueCatalogFile))
            {
                var bakfile = FSUtil.IssueCatalogFile + ".bak";
                if (File.Exists(bakfile)) File.Delete(bakfile);
                File.Move(FSUtil.IssueCatalogFile, bakfile);
            }
            using (var sw = new StreamWriter(FSUtil.IssueCatalogFile))
            {
                // Write the updated catalog back to the data file.
                foreach (var item in FSUtil.IssueCatalog)
                {
                    sw.WriteLine(item.Value.Serialize());
                }
            }
        }

        private void onIssueLevelSelectedIndexChanged(object sender, EventArgs e)
        {
            
        }

        #endregion

    }
}
