/*
 * Puts message box display behind an interface. Each overload adds one more option (title, then
 * buttons, then icon) and returns the DialogResult.
 */
using System;

using System.Windows.Forms;

namespace WelnoVex.General.Interfaces
{
    public interface IMessageBox
    {
        DialogResult Show(String message);
        DialogResult Show(String message, String title);
        
        DialogResult Show(String message, String title, MessageBoxButtons buttons);

        DialogResult Show(String message, String title, MessageBoxButtons buttons, MessageBoxIcon icon);

    }

}
