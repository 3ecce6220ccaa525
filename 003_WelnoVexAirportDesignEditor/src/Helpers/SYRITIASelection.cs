using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using WelnoVex.AirportDesignEditor.Shapes;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    public delegate void SelectionChangedEventHandler(SYRITIASelection selection);

    /// <summary>
    /// The shapes selected on the map, in the order they were picked. Adding draws a shape
    /// selected, removing and clearing draw it normal again; each change is announced.
    /// </summary>
    public class SYRITIASelection
    {
        public event SelectionChangedEventHandler SelectionChanged;

        public List<SYRITIAShapeBase> Items { get; } = new List<SYRITIAShapeBase>();

        public int Count => Items.Count;

        public bool GotSelected => Items.Count > 0;

        public bool MultipleSelected => Items.Count > 1;

        public SYRITIAShapeBase FirstSelected => Items.FirstOrDefault();

        public void Add(SYRITIAShapeBase shape)
        {
            if (shape == null || Items.Contains(shape)) return;
            Items.Add(shape);
            if (!shape.IsSelected) shape.Selected(true);
            changed();
        }

        public void Remove(SYRITIAShapeBase shape)
        {
            if (!Items.Remove(shape)) return;
            shape.Selected(false);
            changed();
        }

        /// <summary>A click: with add (Shift or Ctrl) the shape joins or leaves the selection, else it alone is selected.</summary>
        public void Click(SYRITIAShapeBase shape, bool add)
        {
            if (!add) ClearAll();
            else if (Items.Contains(shape)) { Remove(shape); return; }
            Add(shape);
        }

        /// <summary>Rubber band: adds the visible shapes whose map bounds lie inside the rectangle.</summary>
        public void AddWithin(RectangleF globalRectangle, IEnumerable<SYRITIAShapeBase> shapes)
        {
            foreach (var shape in shapes)
                if (shape.Visible && shape.Pickable && !shape.GlobalBounds.IsEmpty && globalRectangle.Contains(shape.GlobalBounds))
                    Add(shape);
        }

        public void ClearAll()
        {
            if (Items.Count == 0) return;
            foreach (var shape in Items.ToList()) shape.Selected(false);
            Items.Clear();
            changed();
        }

        /// <summary>One line per selected shape: its short name.</summary>
        public override string ToString()
        {
            return string.Join("\r\n", Items.Select(shape => shape.ShortName()));
        }

        private void changed()
        {
            SelectionChanged?.Invoke(this);
        }
    }
}
