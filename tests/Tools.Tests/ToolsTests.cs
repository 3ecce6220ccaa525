/*
 * Holds the editor tool tests: options, settings import, log mail and update checks. Each test
 * drives the real dialogs through handlers registered with WhenShown before the menu click that
 * opens them. MessageBoxes answers any boxes and records their texts. The tests change the shared
 * global and per-version settings files, so each one restores them in a finally block. Sharing the
 * "Editor" collection keeps these tests from running in parallel.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using AMS.Profile;
using Editor.Tests;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using Xunit;

namespace Tools.Tests
{
    [Collection("Editor")]
    public partial class ToolsTests
    {
        /// <summary>
        /// The fixture supplies VersionFolder, where the per-version settings and data live.
        /// </summary>
        private readonly EditorFixture editor;

        public ToolsTests(EditorFixture editor)
        {
            this.editor = editor;
        }

        /// <summary>
        /// The search covers nested controls. Single throws if the name matches no control or more
        /// than one.
        /// </summary>
        private static T Find<T>(Control form, string name) where T : Control
        {
            return (T)form.Controls.Find(name, true).Single();
        }

        /// <summary>
        /// This global settings file beside the program is separate from the Settings.ini in the
        /// version folder.
        /// </summary>
        private static readonly string GlobalSettingsFile = Path.Combine(Application.StartupPath, "Settings.ini");

        /// <summary>The global settings file's text, to put back after a test that changes it.</summary>
        private static string GlobalSettingsText()
        {
            // A missing file gives an empty string, so restoring it later writes an empty file.
            return File.Exists(GlobalSettingsFile) ? File.ReadAllText(GlobalSettingsFile) : string.Empty;
        }

        private static void Click(MainEditor main, string menu, string entry)
        {
            // The entry is matched on its exact text, including the & mnemonic marker.
            main.Menu(menu).DropDownItems.Cast<ToolStripItem>().Single(i => i.Text == entry).PerformClick();
        }

        [Fact]
        public void OptionsSavesPathsAndUnitsAndTheStartPutsThemInForce()
        {
            // A fresh name that exists nowhere, so it can only come from this test's save.
            string fsFolder = Path.Combine(Path.GetTempPath(), "fs-" + Guid.NewGuid().ToString("N"));
            EditorFixture.WhenShown<ProgramOptions>(options =>
            {
                Find<ComboBox>(options, "altitudeSetting").SelectedIndex = (int)AltitudeUnits.Meters;
                Find<TextBox>(options, "fsPath").Text = fsFolder;
                Find<Button>(options, "saveButton").PerformClick();
            });
            try
            {
                Click(new MainEditor(), "&Settings", "&Options...");
                // The dialog writes to the per-version settings file, which is read back here.
                var saved = new Ini(Path.Combine(editor.VersionFolder, "Settings.ini"));
                Assert.Equal((int)AltitudeUnits.Meters, saved.GetValue("UNITS", "Altitude", 0));
                Assert.Equal(fsFolder, saved.GetValue("PATHS", "FsPath", string.Empty));

                // Feet is set first, so the Meters assertion proves that ApplySettings read the
                // saved value.
                DefinedUnits.Altitude = AltitudeUnits.Feet;
                StartUp.ApplySettings();
                Assert.Equal(AltitudeUnits.Meters, DefinedUnits.Altitude);
                Assert.Equal(fsFolder, Paths.FsPath);
                // A fresh dialog fills its combo box from the saved setting.
                using (var again = new ProgramOptions())
                    Assert.Equal("Meters", Find<ComboBox>(again, "altitudeSetting").Text);
            }
            finally
            {
                // Restores altitude index 0 and the version folder as FsPath, then reapplies them
                // so later tests see those values.
                G.Settings.SetValue("UNITS", "Altitude", 0);
                G.Settings.SetValue("PATHS", "FsPath", editor.VersionFolder);
                StartUp.ApplySettings();
            }
        }

        [Fact]
        public void ImportTakesOnlyAnEditorFolderAndCopiesItsSettingsAndData()
        {
            // The source starts without the editor executable, so the first pick must be refused.
            string source = Path.Combine(Path.GetTempPath(), "install-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(source, "FSX"));
            File.WriteAllText(Path.Combine(source, "FSX", "colors.dat"), "IMPORTED,1,2,3\r\n");
            File.WriteAllText(Path.Combine(source, "FSX", "Settings.ini"), "[GENERAL]\r\nDesignerInitials=IMP\r\n");
            string colors = Path.Combine(editor.VersionFolder, "colors.dat"), settings = Path.Combine(editor.VersionFolder, "Settings.ini");
            string oldColors = File.ReadAllText(colors);
            // "OLD" is set so that the import's "IMP" is clearly a replacement.
            G.Settings.SetValue("GENERAL", "DesignerInitials", "OLD");
            bool refused = false;
            string global = GlobalSettingsText();
            EditorFixture.WhenShown<ImportSettingsAndData>(dialog =>
            {
                Action choose = () =>
                {
                    typeof(ImportSettingsAndData).GetField("sourcePath", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).SetValue(dialog, source);
                    typeof(ImportSettingsAndData).GetMethod("ProcessDialog", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(dialog, null);
                };
                choose();
                refused = !Find<Button>(dialog, "importButton").Enabled;
                // Adding the executable makes the second pick acceptable.
                File.WriteAllText(Path.Combine(source, "Airport Design Editor.exe"), string.Empty);
                choose();
                foreach (CheckBox option in Find<GroupBox>(dialog, "importOptionsGroupBox").Controls.OfType<CheckBox>())
                    option.Checked = option.Name == "importSettings" || option.Name == "importColors";
                Find<Button>(dialog, "importButton").PerformClick();
            });
            try
            {
                using (var boxes = new MessageBoxes(DialogResult.OK))
                {
                    Click(new MainEditor(), "&Settings", "&Import Settings and Data...");
                    Assert.True(refused);
                    Assert.Contains("does not contain a copy of Airport Design Editor", boxes.Texts[0]);
                }
                Assert.Equal("IMPORTED,1,2,3\r\n", File.ReadAllText(colors));
                // The import keeps the replaced colors.dat as colors.dat.bak.
                Assert.Equal(oldColors, File.ReadAllText(colors + ".bak"));
                Assert.Equal("IMP", G.Settings.GetValue("GENERAL", "DesignerInitials", string.Empty));
            }
            finally
            {
                File.WriteAllText(colors, oldColors);
                // Puts back a fixed initials value rather than the value from before the test.
                G.Settings.SetValue("GENERAL", "DesignerInitials", "SYRITIA");
                File.WriteAllText(GlobalSettingsFile, global);
            }
        }

        [Fact]
        public void SendLogMailsTheLogToTheServerTheSettingNames()
        {
            var certificate = new X509Certificate2(Path.Combine(Application.StartupPath, "loopback.pfx"), "loopback");
            // A marker written to the log, which must turn up in the decoded attachment.
            SDELog.LogInfo("send-log marker");
            string global = GlobalSettingsText();
            ServicePointManager.ServerCertificateValidationCallback = (s, c, chain, errors) => c.GetCertHashString() == certificate.GetCertHashString();
            using (var server = new SmtpReceiver(certificate))
            using (var boxes = new MessageBoxes(DialogResult.OK))
            {
                SYRITIAEnvironment.GlobalSettings.SetValue("LOG", "SmtpServer", "localhost");
                SYRITIAEnvironment.GlobalSettings.SetValue("LOG", "SmtpPort", server.Port);
                EditorFixture.WhenShown<SendLog>(dialog =>
                {
                    // The dialog's only text box. Its value appears in the subject as "SYRITIA
                    // Log: 1234".
                    dialog.Controls.OfType<TextBox>().Single().Text = "1234";
                    dialog.Controls.OfType<Button>().Single(b => b.Text == "Send").PerformClick();
                });
                try
                {
                    Click(new MainEditor(), "&Help", "Send &Log...");
                    string message = server.Received(20);
                    Assert.Equal(new[] { "Log has been sent" }, boxes.Texts);
                    Assert.Contains("Subject: SYRITIA Log: 1234", message);
                    Assert.Contains("To: userlog@logs.example", message);
                    string name = Path.GetFileName(TracerX.Logger.FileLogging.FullPath);
                    string attachment = message.Substring(message.IndexOf("attachment; filename=" + name, StringComparison.OrdinalIgnoreCase));
                    // The same extraction as the project test: header lines up to the blank line
                    // are skipped and the base64 lines are joined.
                    attachment = string.Concat(attachment.Split(new[] { Environment.NewLine }, StringSplitOptions.None).SkipWhile(l => l.Length > 0).Skip(1).TakeWhile(l => l.Length > 0));
                    Assert.Contains("send-log marker", Encoding.UTF8.GetString(Convert.FromBase64String(attachment)));
                }
                finally
                {
                    File.WriteAllText(GlobalSettingsFile, global);
                    ServicePointManager.ServerCertificateValidationCallback = null;
                }
            }
        }

        [Fact]
        public void TheUpdateCheckStartsTheDownloaderOnlyForANewerVersion()
        {
            string global = GlobalSettingsText();
            string downloader = Path.Combine(Application.StartupPath, "SYRITIADownloader.exe"), arguments = downloader + ".args";
            // A shell script stands in for the downloader. It writes its arguments to the .args
            // file, whose appearance shows that it ran. chmod makes it executable.
            File.WriteAllText(downloader, "#!/bin/sh\necho \"$@\" > \"$0.args\"\n");
            using (var chmod = System.Diagnostics.Process.Start("chmod", "+x \"" + downloader + "\"")) chmod.WaitForExit();
            using (var server = new HttpFileServer())
            using (var boxes = new MessageBoxes(DialogResult.Yes))
            {
                SYRITIAEnvironment.GlobalSettings.SetValue("UPDATER", "InformationSource", server.Address + "syritia_updater_info.dat");
                SYRITIAEnvironment.GlobalSettings.SetValue("UPDATER", "ServerHost", "127.0.0.1");
                try
                {
                    server.Body = "1\n48\n2\nZ\n" + server.Address + "update.zip\nVersion 1.48.2 is out.\n";
                    // MessageBoxes answers Yes to the offered update.
                    Assert.False(MainEditor.CheckForUpdate(false));
                    // The downloader runs as a separate process, so the test polls for up to 100 ×
                    // 100 ms.
                    for (int i = 0; i < 100 && !File.Exists(arguments); i++) Thread.Sleep(100);
                    Assert.Equal(server.Address + "update.zip Z 1.4802", File.ReadAllText(arguments).Trim());
                    Assert.StartsWith("Version 1.48.2 is out.", boxes.Texts.Single());
                    File.Delete(arguments);

                    // For this body, the menu command is expected to report that the version is
                    // current.
                    server.Body = "1\n47\n11\nZ\n" + server.Address + "update.zip\nSame version.\n";
                    Click(new MainEditor(), "&Help", "Check for &Updates...");
                    Assert.Equal("You have the latest version", boxes.Texts.Last());

                    server.Body = "one\n48\n2\n";
                    Assert.True(MainEditor.CheckForUpdate(true));
                    Assert.StartsWith("Failed to read Updater File", boxes.Texts.Last());
                    // Waits half a second, then confirms that no downloader wrote arguments after
                    // the failed read.
                    Thread.Sleep(500);
                    Assert.False(File.Exists(arguments));
                }
                finally
                {
                    File.WriteAllText(GlobalSettingsFile, global);
                    File.Delete(downloader);
                    File.Delete(arguments);
                }
            }
        }

        [Fact]
        public void TheStartChecksForUpdatesOnceTheReminderFrequencyHasPassed()
        {
            Ini global = SYRITIAEnvironment.GlobalSettings;
            string text = GlobalSettingsText();
            try
            {
                // With a frequency of 10, a last check 9 days ago is not yet due. Dates are stored
                // as yyyyMMdd integers.
                global.SetValue("UPDATER", "Frequency", 10);
                global.SetValue("UPDATER", "LastDateChecked", int.Parse(DateTime.Today.AddDays(-9).ToString("yyyyMMdd")));
                Assert.False(MainEditor.UpdateCheckDue());
                global.SetValue("UPDATER", "LastDateChecked", int.Parse(DateTime.Today.AddDays(-10).ToString("yyyyMMdd")));
                // At 10 days the check is due, and UpdateCheckDue stores today's date, so the next
                // call is not due.
                Assert.True(MainEditor.UpdateCheckDue());
                Assert.Equal(U.CurrentDateToInt(), global.GetValue("UPDATER", "LastDateChecked", 0));
                Assert.False(MainEditor.UpdateCheckDue());
                // Turning the reminder off makes the check not due, even with a last date of 0.
                global.SetValue("UPDATER", "LastDateChecked", 0);
                global.SetValue("UPDATER", "UseReminder", false);
                Assert.False(MainEditor.UpdateCheckDue());
            }
            finally
            {
                File.WriteAllText(GlobalSettingsFile, text);
            }
        }
    }

}
