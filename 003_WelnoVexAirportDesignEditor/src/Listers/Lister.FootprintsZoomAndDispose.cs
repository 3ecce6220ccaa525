/*
 * The Lister form's footprint button checks that the list has rows and that every model at the
 * current airport has its model file. It then calls GetTriangles(true) on each model and commits
 * the footprint database once at the end. The zoom checkbox saves its state under a settings key
 * for each list type, and Dispose frees the designer components.
 */
using AMS.Profile;
using BrightIdeasSoftware;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery;
using SceneryObject = WelnoVex.Flightsim.Scenery.SceneryObject;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor.Listers
{
	public partial class Lister : Form
	{
		private ListType selectedListType;

        private ObjectListView objectList1;

        private Button generateFPs;

        private CheckBox useZoom;

        private System.ComponentModel.IContainer components = null;
        private void OnGenerateFPsClick(object sender, EventArgs e)
		{
			// This checks the list's row count, but the models handled below come from the current
			// airport, not from the list's rows.
			if (this.objectList1.Items.Count == 0)
			{
				MessageBox.Show("No Models to work with", "Model Footprints", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
			}
			List<SceneryObject.Model> modelList = U.GetModelList(FSEnvironment.CurrentAirport);
			foreach (SceneryObject.Model model in modelList)
			{
				if (!model.ModelFileFound)
				{
					MessageBox.Show("You have a missing model file. Please check all file paths and try again", "Model Footprints", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					return;
				}
			}
			// The button stays disabled until the user dismisses the completion message.
			this.generateFPs.Enabled = false;
			foreach (SceneryObject.Model model2 in U.GetModelList(FSEnvironment.CurrentAirport))
			{
				if (model2.ModelFileFound)
				{
					model2.GetTriangles(true);
				}
			}
			// Commit runs once, after every model has been processed.
			ModelFootprintDatabaseManager.Commit();
			MessageBox.Show("Footprints Done", "Model Footprints", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			this.generateFPs.Enabled = true;
		}
		private void OnUseZoomCheckedChanged(object sender, EventArgs e)
		{			
			// The value is stored in section LISTER under the list type name plus "_useZoom" (type
			// Runways gives Runways_useZoom), and is "True" or "False".
			G.Settings.SetValue("LISTER", 
				   this.selectedListType.ToString() + 
				   "_useZoom", 
				   this.useZoom.Checked.ToString());
		}
		/// <summary>
		/// Handles the discarding of resources.
		/// </summary>
		/// <param name="disposing">
		/// Specifies whether managed resource must be discarded;
		/// <code>true</code> if managed resources must be discarded,
		/// <code>false</code> otherwise.
		/// </param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			// The base Dispose always runs, whether or not disposing is true.
			base.Dispose(disposing);
		}
	}
}
