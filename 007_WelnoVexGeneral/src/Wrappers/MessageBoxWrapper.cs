/*
 * Each Show overload passes its arguments straight to the MessageBox.Show overload of the same
 * shape and returns the DialogResult of the button the user pressed, so callers depend only on
 * IMessageBox. Each call waits until the box is closed.
 */
using System;
using System.Windows.Forms;
using WelnoVex.General.Interfaces;

namespace WelnoVex.General.Wrappers
{
    /// <summary>
    /// IMessageBox over the Windows Forms message box.
    /// </summary>
    public class MessageBoxWrapper : IMessageBox
    {
        public DialogResult Show(String message)
        {
            return MessageBox.Show(message);
        }

        public DialogResult Show(String message, String title)
        {
            return MessageBox.Show(message, title);
        }

        public DialogResult Show(String message, String title, MessageBoxButtons buttons)
        {
            return MessageBox.Show(message, title, buttons);
        }

        public DialogResult Show(String message, String title, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            return MessageBox.Show(message, title, buttons, icon);
        }
    }
}
