using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>
    /// Generic advanced context menu strip supporting advanced key press processing
    /// </summary>
    /// <remarks>
    /// Currently it disables the keyboard "D" press
    /// </remarks>
    public class AdvancedContextMenuStrip : ContextMenuStrip
    {
        /// <summary>
        /// <see cref="ContextMenuStrip.ProcessCmdKey"/>
        /// </summary>
        /// <remarks>
        /// If we have a 'D' key press we close the context menu.
        /// </remarks>
        protected override bool ProcessCmdKey(ref Message m, Keys keyData)
        {
            // Masking with Keys.KeyCode strips Shift, Ctrl and Alt, so any combination that
            // includes D also closes the menu.
            if ((keyData & Keys.KeyCode) == Keys.D)
            {
                Close();
                // Returning true marks the key as handled, so the base class never sees it.
                return true;
            }

            return base.ProcessCmdKey(ref m, keyData);
        }
    }
}
