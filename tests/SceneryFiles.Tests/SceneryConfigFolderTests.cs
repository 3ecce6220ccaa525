using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Helpers;
using Editor.Tests;
using Xunit;

namespace SceneryFiles.Tests
{
    public partial class SceneryFilesTests
    {
        /// <summary>Settings > Options saves [PATHS] SceneryCfg as the folder holding scenery.cfg, and the scan reads that folder's file.</summary>
        [Fact]
        public void TheSceneryConfigFolderThatOptionsSavesIsScanned()
        {
            FSEnvironment.SceneryConfigPath = string.Empty;
            EditorFixture.WhenShown<ProgramOptions>(options =>
            {
                options.Controls.Find("sceneryCfgPath", true).Single().Text = sim;
                ((Button)options.Controls.Find("saveButton", true).Single()).PerformClick();
            });
            try
            {
                main.Menu("&Settings").DropDownItems.Cast<ToolStripItem>().Single(i => i.Text == "&Options...").PerformClick();
                Assert.Equal(sim, G.Settings.GetValue("PATHS", "SceneryCfg", string.Empty));
                Assert.Equal(new[] { "0005|Yes|kfpa_high.bgl|Yes|No|Yes", "0003|Yes|kfpa_low.bgl|Yes|No|Yes" }, Scan());
            }
            finally
            {
                G.Settings.SetValue("PATHS", "SceneryCfg", string.Empty);
            }
        }
    }
}
