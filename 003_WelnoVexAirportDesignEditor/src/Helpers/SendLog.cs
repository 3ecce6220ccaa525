/*
 * A fixed-size dialog takes a name and an include-the-project choice, then on Send stores that
 * choice in G, raises G.SendingLog and mails the TracerX log file through EmailSender under a wait
 * cursor. Cancel closes it with DialogResult.Cancel; a finished send closes it with OK.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>Mails the program's log file, under an ID the user gives, through EmailSender.</summary>
    public class SendLog : Form
    {
        private readonly TextBox logId = new TextBox { Location = new Point(90, 12), Width = 200 };
        private readonly CheckBox includeProject = new CheckBox { Text = "Include the project", Location = new Point(12, 42), AutoSize = true };

        public SendLog(bool includeProjectInLog)
        {
            Text = "Send Log";
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(304, 104);
            // The box starts from the value the caller passes in.
            includeProject.Checked = includeProjectInLog;
            var send = new Button { Text = "Send", Location = new Point(134, 70) };
            var cancel = new Button { Text = "Cancel", Location = new Point(215, 70), DialogResult = DialogResult.Cancel };
            send.Click += OnSendClick;
            Controls.AddRange(new Control[] { new Label { Text = "Your name", Location = new Point(12, 15), AutoSize = true }, logId, includeProject, send, cancel });
            // Enter clicks Send and Escape clicks Cancel.
            AcceptButton = send;
            CancelButton = cancel;
        }

        private void OnSendClick(object sender, EventArgs e)
        {
            // The choice is stored in G before EmailSender is created.
            G.IncludeProjectInSendLog = includeProject.Checked;
            G.SendingLog = true;
            Cursor = Cursors.WaitCursor;
            // The sender is disposed as soon as Send returns.
            using (var emailSender = new EmailSender(logId.Text, TracerX.Logger.FileLogging.FullPath, 20))
            {
                emailSender.Send();
            }
            Cursor = Cursors.Default;
            G.SendingLog = false;
            // Setting DialogResult closes a modal form and reports OK to its caller.
            DialogResult = DialogResult.OK;
        }
    }
}
