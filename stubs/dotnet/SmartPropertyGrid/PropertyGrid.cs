// Stand-in for VisualHint's Smart PropertyGrid: categories and properties appended by id, each
// property bound to a member of a target object and edited in place (text box, list, check box or
// up-down), the value written back to the target through its type converter and validator; the
// comment of the focused property is shown below the grid.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace VisualHint.SmartPropertyGrid
{
    public class PropertyFeel
    {
        internal PropertyFeel(string name) { Name = name; }

        public string Name { get; private set; }
    }

    public class PropertyLook { }

    /// <summary>Shows a boolean value as a check box.</summary>
    public class PropertyCheckboxLook : PropertyLook { }

    public abstract class PropertyValidatorBase
    {
        public abstract bool Check(object value);
    }

    public class PropertyValidatorMinMax : PropertyValidatorBase
    {
        public PropertyValidatorMinMax(double min, double max)
        {
            Min = min;
            Max = max;
        }

        public double Min { get; private set; }
        public double Max { get; private set; }

        public override bool Check(object value)
        {
            double v = Convert.ToDouble(value, CultureInfo.InvariantCulture);
            return v >= Min && v <= Max;
        }
    }

    /// <summary>The value of a property: the named member of its target object.</summary>
    public class PropertyValue
    {
        readonly object target;
        readonly PropertyInfo member;
        string[] displayed;

        internal PropertyValue(object target, string propertyName)
        {
            this.target = target;
            member = target == null ? null : target.GetType().GetProperty(propertyName, BindingFlags.Public | BindingFlags.Instance);
        }

        public bool ReadOnly { get; set; }
        public PropertyValidatorBase Validator { get; set; }

        internal Type ValueType { get { return member == null ? typeof(string) : member.PropertyType; } }
        internal bool Editable { get { return !ReadOnly && member != null && member.CanWrite; } }

        public object GetValue() { return member == null ? null : member.GetValue(target, null); }

        /// <summary>Strings shown for the values in order (false/true, or the enum's members); "" shows none.</summary>
        public void ResetDisplayedValues(params string[] values) { displayed = values; }

        /// <summary>The choices a list offers: the values with the strings shown for them.</summary>
        internal KeyValuePair<object, string>[] Choices()
        {
            object[] values = ValueType == typeof(bool) ? new object[] { false, true }
                : ValueType.IsEnum ? Enum.GetValues(ValueType).Cast<object>().ToArray() : new object[0];
            return values.Select((v, i) => new KeyValuePair<object, string>(v,
                displayed != null && i < displayed.Length && displayed[i].Length > 0 ? displayed[i] : v.ToString())).ToArray();
        }

        internal string DisplayString()
        {
            object v = GetValue();
            var choice = Choices().FirstOrDefault(c => Equals(c.Key, v));
            return choice.Value ?? (v == null ? string.Empty : TypeDescriptor.GetConverter(ValueType).ConvertToString(null, CultureInfo.CurrentCulture, v));
        }

        /// <summary>Converts and checks the value, then writes it; false when it is refused.</summary>
        internal bool TrySet(object value)
        {
            if (!Editable) return false;
            try
            {
                if (value is string && ValueType != typeof(string))
                    value = TypeDescriptor.GetConverter(ValueType).ConvertFromString(null, CultureInfo.CurrentCulture, (string)value);
                else if (value != null && !ValueType.IsInstanceOfType(value))
                    value = Convert.ChangeType(value, ValueType, CultureInfo.CurrentCulture);
                if (Validator != null && !Validator.Check(value)) return false;
                member.SetValue(target, value, null);
                return true;
            }
            catch (Exception ex) when (ex is FormatException || ex is NotSupportedException || ex is InvalidCastException || ex is OverflowException || ex is ArgumentException)
            {
                return false;
            }
        }
    }

    public class Property
    {
        internal Property(int id, string name, int depth, PropertyValue value, string comment)
        {
            Id = id;
            Name = name;
            Depth = depth;
            Value = value;
            Comment = comment;
            Visible = true;
        }

        public int Id { get; private set; }
        public string Name { get; private set; }
        public string Comment { get; private set; }
        public PropertyFeel Feel { get; set; }
        public PropertyLook Look { get; set; }

        /// <summary>Null for a category.</summary>
        public PropertyValue Value { get; private set; }

        internal int Depth { get; private set; }
        internal bool Visible { get; set; }
        internal Control[] Controls { get; set; }
    }

    public class PropertyEnumerator
    {
        internal PropertyEnumerator(Property property) { Property = property; }

        public Property Property { get; private set; }
    }

    public class PropertyChangedEventArgs : EventArgs
    {
        public PropertyChangedEventArgs(PropertyEnumerator propertyEnum) { PropertyEnum = propertyEnum; }

        public PropertyEnumerator PropertyEnum { get; private set; }
    }

    public class InPlaceCtrlVisibleEventArgs : EventArgs
    {
        public InPlaceCtrlVisibleEventArgs(PropertyEnumerator propertyEnum, Control inPlaceCtrl)
        {
            PropertyEnum = propertyEnum;
            InPlaceCtrl = inPlaceCtrl;
        }

        public PropertyEnumerator PropertyEnum { get; private set; }
        public Control InPlaceCtrl { get; private set; }
    }

    /// <summary>The in-place list of choices; with RealtimeChange each new choice is written at once, else when the list closes.</summary>
    public class PropInPlaceList : ComboBox
    {
        public bool RealtimeChange { get; set; }
    }

    public class PropertyGrid : UserControl
    {
        public enum NavigationKeyModes { NAVIGATE_LIKE_EXCEL, NAVIGATE_LIKE_TREE }

        public enum TabKeyNavigationModes { TAB_KEY_NAVIGATES, TAB_KEY_IS_STANDARD }

        readonly List<PropertyEnumerator> rows = new List<PropertyEnumerator>();
        readonly Dictionary<Type, string> feelByType = new Dictionary<Type, string>();
        readonly Dictionary<Type, Type> lookByType = new Dictionary<Type, Type>();
        readonly Panel grid = new Panel { Dock = DockStyle.Fill, AutoScroll = true };
        readonly Label comments = new Label { Dock = DockStyle.Bottom, Height = 50, Padding = new Padding(4) };
        readonly ToolTip tips = new ToolTip();
        bool loading, dirty, queued;

        public PropertyGrid()
        {
            Controls.Add(grid);
            Controls.Add(comments);
            CommentsVisibility = true;
        }

        public bool CommentsVisibility { get { return comments.Visible; } set { comments.Visible = value; } }
        public Color CommentsBackColor { get { return comments.BackColor; } set { comments.BackColor = value; } }
        public Color CommentsForeColor { get { return comments.ForeColor; } set { comments.ForeColor = value; } }
        public int CommentsHeight { get { return comments.Height; } set { comments.Height = value; } }
        public Color GridBackColor { get { return grid.BackColor; } set { grid.BackColor = value; } }
        /// <summary>
        /// These three are only stored in this stub, which draws no toolbar and handles no
        /// navigation keys itself; Smart PropertyGrid uses them to show its toolbar and to choose
        /// how arrow and Tab keys move between rows.
        /// </summary>
        public bool ToolbarVisibility { get; set; }
        public NavigationKeyModes NavigationKeyMode { get; set; }
        public TabKeyNavigationModes TabKeyNavigationMode { get; set; }

        /// <summary>Values of this type get the named feel (e.g. "checkbox") unless a property says otherwise.</summary>
        public void RegisterFeelAttachment(Type valueType, string feelName) { feelByType[valueType] = feelName; }

        public void RegisterLookAttachment(Type valueType, Type lookType) { lookByType[valueType] = lookType; }

        public PropertyFeel GetRegisteredFeel(string feelName) { return new PropertyFeel(feelName); }

        public void Clear()
        {
            rows.Clear();
            comments.Text = string.Empty;
            foreach (Control c in grid.Controls.Cast<Control>().ToArray()) c.Dispose();
        }

        public PropertyEnumerator AppendRootCategory(int id, string name) { return Append(new Property(id, name, 0, null, null)); }

        public PropertyEnumerator AppendSubCategory(PropertyEnumerator parent, int id, string name)
        {
            return Append(new Property(id, name, parent.Property.Depth + 1, null, null));
        }

        public PropertyEnumerator AppendProperty(PropertyEnumerator parent, int id, string name, object target, string propertyName, string comment)
        {
            var value = new PropertyValue(target, propertyName);
            var p = new Property(id, name, parent.Property.Depth + 1, value, comment);
            string feel;
            if (feelByType.TryGetValue(value.ValueType, out feel)) p.Feel = new PropertyFeel(feel);
            Type look;
            if (lookByType.TryGetValue(value.ValueType, out look)) p.Look = (PropertyLook)Activator.CreateInstance(look);
            return Append(p);
        }

        public PropertyEnumerator FindProperty(int id) { return rows.FirstOrDefault(r => r.Property.Id == id); }

        public void ShowProperty(PropertyEnumerator propEnum, bool show)
        {
            if (propEnum == null || propEnum.Property.Visible == show) return;
            propEnum.Property.Visible = show;
            Relayout();
        }

        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e) { }

        protected virtual void OnInPlaceCtrlVisible(InPlaceCtrlVisibleEventArgs e) { }

        PropertyEnumerator Append(Property p)
        {
            var e = new PropertyEnumerator(p);
            rows.Add(e);
            // The row's controls are made at the next layout, after the caller has set its feel,
            // look, displayed values and validator.
            dirty = true;
            if (IsHandleCreated && !queued)
            {
                queued = true;
                BeginInvoke((Action)(() => { queued = false; if (dirty) Relayout(); }));
            }
            return e;
        }

        /// <summary>Places the shown rows one under another; each row's controls are made once.</summary>
        void Relayout()
        {
            dirty = false;
            loading = true;
            grid.SuspendLayout();
            int y = grid.AutoScrollPosition.Y, rowHeight = Font.Height + 10, labelWidth = Math.Max(120, grid.ClientSize.Width * 2 / 5);
            foreach (PropertyEnumerator e in rows)
            {
                Property p = e.Property;
                if (p.Controls == null)
                {
                    var label = new Label { Text = p.Name, AutoSize = false };
                    if (p.Value == null) label.Font = new Font(Font, FontStyle.Bold);
                    else if (!string.IsNullOrEmpty(p.Comment)) tips.SetToolTip(label, p.Comment);
                    p.Controls = p.Value == null ? new Control[] { label } : new[] { label, Editor(e) };
                    if (p.Controls.Length > 1)
                        p.Controls[1].Enter += (s, a) =>
                        {
                            comments.Text = p.Name + Environment.NewLine + p.Comment;
                            OnInPlaceCtrlVisible(new InPlaceCtrlVisibleEventArgs(e, p.Controls[1]));
                        };
                    grid.Controls.AddRange(p.Controls);
                }
                foreach (Control c in p.Controls) c.Visible = p.Visible;
                if (!p.Visible) continue;
                int left = 4 + 12 * p.Depth;
                p.Controls[0].SetBounds(left, y + 3, (p.Value == null ? grid.ClientSize.Width : labelWidth) - left, rowHeight - 4);
                if (p.Controls.Length > 1) p.Controls[1].SetBounds(labelWidth, y + 2, Math.Max(60, grid.ClientSize.Width - labelWidth - 4), rowHeight - 4);
                y += rowHeight;
            }
            grid.ResumeLayout();
            loading = false;
        }

        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            if (dirty || (e.AffectedControl == this && e.AffectedProperty == "Bounds")) Relayout();
        }

        Control Editor(PropertyEnumerator e)
        {
            PropertyValue v = e.Property.Value;
            string feel = e.Property.Feel == null ? null : e.Property.Feel.Name;
            if (v.ValueType == typeof(bool) && (feel == "checkbox" || e.Property.Look is PropertyCheckboxLook))
            {
                var cb = new CheckBox { Checked = (bool)(v.GetValue() ?? false), Enabled = v.Editable };
                cb.CheckedChanged += (s, a) => Commit(e, cb.Checked, cb);
                return cb;
            }
            KeyValuePair<object, string>[] choices = v.Choices();
            if (choices.Length > 0)
            {
                var list = new PropInPlaceList { DropDownStyle = ComboBoxStyle.DropDownList, Enabled = v.Editable };
                list.Items.AddRange(choices.Select(c => (object)c.Value).ToArray());
                list.SelectedIndex = Array.FindIndex(choices, c => Equals(c.Key, v.GetValue()));
                list.SelectedIndexChanged += (s, a) => { if (list.RealtimeChange || !list.DroppedDown) Commit(e, choices[list.SelectedIndex].Key, list); };
                list.DropDownClosed += (s, a) => { if (list.SelectedIndex >= 0) Commit(e, choices[list.SelectedIndex].Key, list); };
                return list;
            }
            var range = v.Validator as PropertyValidatorMinMax;
            if (feel == "editupdown" && range != null)
            {
                var ud = new NumericUpDown { Minimum = (decimal)range.Min, Maximum = (decimal)range.Max, DecimalPlaces = 2, Enabled = v.Editable };
                ud.Value = Math.Max(ud.Minimum, Math.Min(ud.Maximum, Convert.ToDecimal(v.GetValue() ?? 0, CultureInfo.InvariantCulture)));
                ud.ValueChanged += (s, a) => Commit(e, ud.Value, ud);
                return ud;
            }
            var tb = new TextBox { Text = v.DisplayString(), ReadOnly = !v.Editable };
            tb.Leave += (s, a) => Commit(e, tb.Text, tb);
            tb.KeyDown += (s, a) => { if (a.KeyCode == Keys.Enter) Commit(e, tb.Text, tb); };
            return tb;
        }

        /// <summary>Writes an edited value; a refused one puts the stored value back in the editor.</summary>
        void Commit(PropertyEnumerator e, object value, Control editor)
        {
            if (loading) return;
            PropertyValue v = e.Property.Value;
            if (Equals(v.DisplayString(), value as string) || Equals(v.GetValue(), value)) return;
            if (v.TrySet(value)) OnPropertyChanged(new PropertyChangedEventArgs(e));
            else if (editor is TextBox) editor.Text = v.DisplayString();
        }
    }
}
