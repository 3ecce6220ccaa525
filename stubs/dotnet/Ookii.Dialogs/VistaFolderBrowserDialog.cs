// Stand-in for Ookii.Dialogs' VistaFolderBrowserDialog: hands on to the WinForms folder browser.
using System.ComponentModel;
using System.Windows.Forms;

namespace Ookii.Dialogs
{
    public class VistaFolderBrowserDialog : Component
    {
        public string SelectedPath { get; set; }

        public string Description { get; set; }

        /// <summary>The WinForms browser has no title of its own: the description is shown either way.</summary>
        public bool UseDescriptionForTitle { get; set; }

        public DialogResult ShowDialog()
        {
            using (var fbd = new FolderBrowserDialog { SelectedPath = SelectedPath ?? string.Empty, Description = Description ?? string.Empty })
            {
                DialogResult dr = fbd.ShowDialog();
                if (dr == DialogResult.OK) SelectedPath = fbd.SelectedPath;
                return dr;
            }
        }
    }
}
