/*
 * Checks that the settings import dialog offers GP Textures when the chosen install holds
 * Lines_Def.txt, and that importing it replaces the copy beside the program. The test builds a
 * throwaway install folder, drives the dialog by reflection inside a WhenShown handler, and opens
 * it from the main editor's Settings menu. Afterwards it puts back the overwritten file and the
 * global settings, and deletes the backup.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Editor.Tests;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Helpers;
using Xunit;

namespace Tools.Tests
{
    public partial class ToolsTests
    {
        /// <summary>Import Settings and Data offers GP Textures from an install holding Lines_Def.txt, and copies it beside the program.</summary>
        [Fact]
        public void ImportOffersAndCopiesTheGpTexturesOfASecondInstall()
        {
            // The FSX folder and the empty executable make the folder count as an editor install,
            // so the dialog accepts it as a source.
            string source = Path.Combine(Path.GetTempPath(), "install-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(source, "FSX"));
            File.WriteAllText(Path.Combine(source, "Airport Design Editor.exe"), string.Empty);
            File.WriteAllText(Path.Combine(source, "Lines_Def.txt"), "Imported | LINES | U=1 | 1 | 1\r\n");
            // The current Lines_Def.txt is kept for the finally block. ReadAllText throws if that
            // file is absent, so the test needs one beside the program.
            string lines = Path.Combine(Application.StartupPath, "Lines_Def.txt"), oldLines = File.ReadAllText(lines);
            string global = GlobalSettingsText();
            string offered = null;
            EditorFixture.WhenShown<ImportSettingsAndData>(dialog =>
            {
                // Sets the private source path and runs ProcessDialog directly, in place of a
                // folder browser.
                typeof(ImportSettingsAndData).GetField("sourcePath", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(dialog, source);
                typeof(ImportSettingsAndData).GetMethod("ProcessDialog", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(dialog, null);
                foreach (CheckBox option in Find<GroupBox>(dialog, "importOptionsGroupBox").Controls.OfType<CheckBox>())
                {
                    if (option.Name == "importGpTextures") offered = option.Enabled + " " + option.Checked + " " + option.Text;
                    // Unticks every option but GP Textures, so only that file is imported.
                    option.Checked = option.Name == "importGpTextures";
                }
                Find<Button>(dialog, "importButton").PerformClick();
            });
            try
            {
                using (new MessageBoxes(DialogResult.OK))
                    Click(new MainEditor(), "&Settings", "&Import Settings and Data...");
                Assert.Equal("True True GP Textures", offered);
                Assert.Equal("Imported | LINES | U=1 | 1 | 1\r\n", File.ReadAllText(lines));
            }
            finally
            {
                File.WriteAllText(lines, oldLines);
                // The import leaves a .bak copy beside the program.
                File.Delete(lines + ".bak");
                File.WriteAllText(GlobalSettingsFile, global);
            }
        }
    }
}
