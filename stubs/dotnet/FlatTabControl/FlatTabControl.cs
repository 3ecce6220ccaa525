// Stand-in for the FlatTabControl control: a WinForms TabControl whose pages take myBackColor.
using System.Drawing;
using System.Windows.Forms;

namespace FlatTabControl
{
    public class FlatTabControl : TabControl
    {
        Color backColor = SystemColors.Control;

        /// <summary>Background of the control's pages.</summary>
        public Color myBackColor
        {
            get { return backColor; }
            set { backColor = value; foreach (TabPage p in TabPages) p.BackColor = value; Invalidate(); }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is TabPage) e.Control.BackColor = backColor;
        }
    }
}
