/*
 * Builds small property-grid dialogs. GridDialog turns an OK click into a call to Save and calls
 * Finish once the window has closed. PropertySubset lets the grid edit copies of chosen values,
 * and the source is left as it was until ApplyTo. MultiEditPropertiesDialog points the grid at
 * many objects at once and only reports whether any value changed.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor.Forms {
    /// <summary>A dialog with a property grid, OK and Cancel; Finish runs when it closes, saved or not.</summary>
    public class GridDialog : Form {
        /// <summary>
        /// Protected so that a subclass chooses what the grid shows: one object, a subset or
        /// several objects.
        /// </summary>
        protected readonly PropertyGrid Grid = new PropertyGrid { Dock = DockStyle.Fill, ToolbarVisible = false };

        public GridDialog(string title) {
            Text = title;
            Size = new Size(380, 320);
            StartPosition = FormStartPosition.CenterParent;
            FormBorderStyle = FormBorderStyle.SizableToolWindow;
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 34 };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            var ok = new Button { Text = "OK" };
            // The OK button has no DialogResult of its own, so the dialog stays open when Save
            // returns false; setting DialogResult to OK is what closes it.
            ok.Click += (s, e) => { if (Save()) DialogResult = DialogResult.OK; };
            buttons.Controls.Add(cancel);
            buttons.Controls.Add(ok);
            Controls.Add(Grid);
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;
            // Finish gets true only when OK closed the dialog; Cancel, Escape or the close box
            // give false.
            FormClosed += (s, e) => Finish(DialogResult == DialogResult.OK);
        }

        /// <summary>Checks the values before OK closes the dialog; false keeps it open.</summary>
        protected virtual bool Save() { return true; }

        protected virtual void Finish(bool saved) { }
    }

    /// <summary>Chosen properties of an object, edited apart from it and written back by ApplyTo.</summary>
    public class PropertySubset : CustomTypeDescriptor {
        private readonly PropertyDescriptorCollection properties;
        public readonly Dictionary<string, object> Values = new Dictionary<string, object>();

        public PropertySubset(object source, params string[] names) {
            var all = TypeDescriptor.GetProperties(source);
            // Names the source lacks are skipped, because the collection's indexer yields null for
            // them.
            var found = names.Select(n => all[n]).Where(p => p != null).ToList();
            // The current values are read once here, and from then on the grid edits these
            // entries, not the source.
            found.ForEach(p => Values[p.Name] = p.GetValue(source));
            properties = new PropertyDescriptorCollection(found.Select(p => (PropertyDescriptor) new ValueProperty(this, p)).ToArray());
        }

        public override PropertyDescriptorCollection GetProperties() { return properties; }
        public override PropertyDescriptorCollection GetProperties(Attribute[] attributes) { return properties; }
        /// <summary>
        /// Returning the subset makes the grid hand it, not the source, to each ValueProperty.
        /// </summary>
        public override object GetPropertyOwner(PropertyDescriptor pd) { return this; }

        public void ApplyTo(object target) {
            var all = TypeDescriptor.GetProperties(target);
            // Every stored value is written back by name, changed or not, through the target's own
            // descriptors, so the target's setters run.
            foreach (var value in Values) all[value.Key].SetValue(target, value.Value);
        }

        private class ValueProperty : PropertyDescriptor {
            private readonly PropertySubset owner;
            private readonly PropertyDescriptor inner;
            /// <summary>
            /// base(inner) copies the name and attributes, which keeps the category, description
            /// and display name in the grid.
            /// </summary>
            public ValueProperty(PropertySubset owner, PropertyDescriptor inner) : base(inner) { this.owner = owner; this.inner = inner; }
            public override Type ComponentType { get { return typeof(PropertySubset); } }
            public override bool IsReadOnly { get { return inner.IsReadOnly; } }
            public override Type PropertyType { get { return inner.PropertyType; } }
            public override bool CanResetValue(object component) { return false; }
            public override object GetValue(object component) { return owner.Values[Name]; }
            /// <summary>
            /// Raising ValueChanged lets the grid refresh after an edit that lives only in the
            /// dictionary.
            /// </summary>
            public override void SetValue(object component, object value) { owner.Values[Name] = value; OnValueChanged(component, EventArgs.Empty); }
            public override void ResetValue(object component) { }
            public override bool ShouldSerializeValue(object component) { return false; }
        }
    }

    /// <summary>Edits the properties that several objects share, all at once; PropertyChanged tells whether any changed.</summary>
    public class MultiEditPropertiesDialog : GridDialog {
        private bool changed;
        public event Action<bool> PropertyChanged;

        public MultiEditPropertiesDialog(List<SceneryBase> items) : base("Edit " + items.Count + " Objects") {
            // Given several objects, the grid shows only the properties they all share, and an
            // edit sets it on each of them at once.
            Grid.SelectedObjects = items.Cast<object>().ToArray();
            Grid.PropertyValueChanged += (s, e) => changed = true;
        }

        /// <summary>
        /// Ignores saved, because the grid's edits are already in the objects, so a change is
        /// reported even after Cancel.
        /// </summary>
        protected override void Finish(bool saved) { PropertyChanged?.Invoke(changed); }
    }
}
