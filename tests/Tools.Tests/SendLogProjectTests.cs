/*
 * Checks that Send Log with "Include the project" ticked mails the saved project file as well as
 * the log. The test saves a one-airport project and points the log mail at an SmtpReceiver, whose
 * certificate the client accepts by hash. It then opens the project and clicks Send. The received
 * message is searched for both attachment names, and the project part is base64-decoded and
 * compared byte for byte with the file.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Windows.Forms;
using Editor.Tests;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using Xunit;

namespace Tools.Tests
{
    public partial class ToolsTests
    {
        /// <summary>Send Log with "Include the project" ticked mails the open project's file beside the log.</summary>
        [Fact]
        public void SendLogWithTheProjectBoxTickedMailsTheProjectFile()
        {
            // The certificate file the loopback receiver presents for STARTTLS.
            var certificate = new X509Certificate2(Path.Combine(Application.StartupPath, "loopback.pfx"), "loopback");
            var project = new SceneryFile { ProjectName = "KLOG" };
            var airport = new Airport { ICAO = "KLOG", AirportName = "Log Field", Latitude = 47.45, Longitude = -122.3, Parent = project };
            project.Items.Add(airport);
            // The project is written to the parent of the version folder, so it sits outside the
            // version's own data.
            string file = Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "klog.ad4");
            project.Save(file);
            string global = GlobalSettingsText();
            ServicePointManager.ServerCertificateValidationCallback = (s, c, chain, errors) => c.GetCertHashString() == certificate.GetCertHashString();
            using (var server = new SmtpReceiver(certificate))
            using (var boxes = new MessageBoxes(DialogResult.OK))
            {
                // Points the log mail at the loopback receiver; server.Port is the free port that
                // the system picked.
                SYRITIAEnvironment.GlobalSettings.SetValue("LOG", "SmtpServer", "localhost");
                SYRITIAEnvironment.GlobalSettings.SetValue("LOG", "SmtpPort", server.Port);
                EditorFixture.WhenShown<SendLog>(dialog =>
                {
                    dialog.Controls.OfType<CheckBox>().Single(b => b.Text == "Include the project").Checked = true;
                    dialog.Controls.OfType<Button>().Single(b => b.Text == "Send").PerformClick();
                });
                try
                {
                    var main = new MainEditor();
                    main.OpenProject(file);
                    Click(main, "&Help", "Send &Log...");
                    // Waits up to 20 seconds for the message; null means no DATA arrived.
                    string message = server.Received(20);
                    Assert.Equal(new[] { "Log has been sent" }, boxes.Texts);
                    Assert.Contains("attachment; filename=" + Path.GetFileName(TracerX.Logger.FileLogging.FullPath), message, StringComparison.OrdinalIgnoreCase);
                    string attachment = message.Substring(message.IndexOf("attachment; filename=klog.ad4", StringComparison.OrdinalIgnoreCase));
                    // The lines after the attachment header are skipped up to the blank line, and
                    // the following non-empty lines are joined. For "...filename=klog.ad4", "",
                    // "QUJD", "REVG", "" this gives "QUJDREVG", the part's base64 text.
                    attachment = string.Concat(attachment.Split(new[] { Environment.NewLine }, StringSplitOptions.None).SkipWhile(l => l.Length > 0).Skip(1).TakeWhile(l => l.Length > 0));
                    Assert.Equal(File.ReadAllBytes(file), Convert.FromBase64String(attachment));
                    // The mail lets go of the files it attached: the project saves again.
                    Assert.True(main.SaveProject(false));
                }
                finally
                {
                    // Resets the include-project flag, so later tests start with the box unticked.
                    G.IncludeProjectInSendLog = false;
                    File.WriteAllText(GlobalSettingsFile, global);
                    ServicePointManager.ServerCertificateValidationCallback = null;
                }
            }
        }
    }
}
