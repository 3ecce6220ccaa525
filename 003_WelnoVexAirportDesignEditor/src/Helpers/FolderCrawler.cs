/*
 * A dialog whose browse button lets the user pick a start folder and shows the chosen path in its
 * read-only text box.
 */
using System;
using System.Windows.Forms;
using AMS.Profile;
using ComponentFactory.Krypton.Toolkit;
using WelnoVex.Flightsim.Helpers;

namespace WelnoVex.AirportDesignEditor.Helpers
{
	public partial class FolderCrawler : KryptonForm
	{
		public FolderCrawler()
		{
			InitializeComponent();
		}

		private void onStartButtonClick(object sender, EventArgs e)
		{

		}

		private void onCancelButtonClick(object sender, EventArgs e)
		{

		}

		private void onGetStartFolderButtonClick(object sender, EventArgs e)
		{
			// The folder chooser opens at the PATHS/LastLibraryPath setting, or at
			// FSEnvironment.VersionFolder when that setting is unset; cancelling leaves the text
			// box as it was.
			var startPath = G.Settings.GetValue("PATHS", "LastLibraryPath", FSEnvironment.VersionFolder);
			GetPathArgs pa = DialogHelper.GetFolder("Select Start Folder", startPath);
			if (pa.Result == DialogResult.Cancel)
				return;
			startFolderTextBox.Text = pa.SelectedPath;
		}

	}
}
