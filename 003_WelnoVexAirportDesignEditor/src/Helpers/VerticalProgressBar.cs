/*
 * Subclasses the WinForms ProgressBar only to add a native style bit when the control is created.
 */
using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    public class VerticalProgressBar : ProgressBar
    {
        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                // ORs in 0x04, keeping every style bit the base ProgressBar requests.
                cp.Style |= 0x04;
                return cp;
            }
        }
    }
}
