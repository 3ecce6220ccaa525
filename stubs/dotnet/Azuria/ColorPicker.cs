// Stand-in for the Azuria colour picker: an owner-drawn drop-down list of the named colours,
// each shown with its swatch; SelectedText picks a colour by name.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Azuria.Controls.ColorPicker
{
    public class ColorPicker : ComboBox
    {
        public ColorPicker()
        {
            DrawMode = DrawMode.OwnerDrawFixed;
            DropDownStyle = ComboBoxStyle.DropDownList;
            Items = null;
        }

        /// <summary>The colour names offered; null offers every named, non-system colour.</summary>
        public new string[] Items
        {
            get { return base.Items.Cast<string>().ToArray(); }
            set
            {
                base.Items.Clear();
                base.Items.AddRange(value ?? Enum.GetValues(typeof(KnownColor)).Cast<KnownColor>()
                    .Select(Color.FromKnownColor).Where(c => !c.IsSystemColor).Select(c => c.Name).ToArray());
            }
        }

        /// <summary>The selected colour's name; setting it selects that colour (case-insensitive).</summary>
        public new string SelectedText
        {
            get { return SelectedItem as string ?? string.Empty; }
            set
            {
                int i = Array.FindIndex(Items, n => string.Equals(n, value, StringComparison.OrdinalIgnoreCase));
                if (i < 0 && !string.IsNullOrEmpty(value)) i = base.Items.Add(value);
                SelectedIndex = i;
            }
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index >= 0)
            {
                string name = (string)base.Items[e.Index];
                var swatch = new Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, 20, e.Bounds.Height - 4);
                using (var b = new SolidBrush(Color.FromName(name))) e.Graphics.FillRectangle(b, swatch);
                e.Graphics.DrawRectangle(Pens.Black, swatch);
                TextRenderer.DrawText(e.Graphics, name, e.Font, new Point(swatch.Right + 4, e.Bounds.Y + 1), e.ForeColor);
            }
            e.DrawFocusRectangle();
            base.OnDrawItem(e);
        }
    }
}
