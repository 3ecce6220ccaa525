/*
 * Shows the given messages in a dialog: a details list with one row per message, in the order
 * given, holding its status name and its text, and a Close button, also the accept button, that
 * closes the form with OK.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace WelnoVex.General.Messaging
{
    /// <summary>Lists the messages an operation gave: each one's status and text.</summary>
    public class MessagesGUI : Form
    {
        public MessagesGUI(List<IMessage> messages)
        {
            Text = "Messages";
            ClientSize = new System.Drawing.Size(560, 300);
            StartPosition = FormStartPosition.CenterParent;
            var list = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
            list.Columns.Add("Status", 80);
            list.Columns.Add("Message", 460);
            foreach (IMessage message in messages)
            {
                // A message with null properties still gets a row, showing NotSet and empty text.
                MessageArgs args = message.Properties ?? new MessageArgs();
                list.Items.Add(new ListViewItem(new[] { args.Status.ToString(), args.Message }));
            }
            var close = new Button { Text = "Close", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
            Controls.Add(list);
            Controls.Add(close);
            AcceptButton = close;
        }
    }
}
