// Stand-in for ObjectListView (BrightIdeasSoftware): a WinForms ListView in details mode over a
// list of model objects, each column showing one aspect (a property path) of the object; with
// selection by object, sorting by column, text filters with highlighting, drag rearranging and a
// saved column layout.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace BrightIdeasSoftware
{
    public delegate object ImageGetterDelegate(object rowObject);

    public class OLVColumn : ColumnHeader
    {
        public OLVColumn()
        {
            IsVisible = true;
            IsEditable = true;
            MaximumWidth = -1;
            LastDisplayIndex = -1;
        }

        /// <summary>Dotted path of the property (or field, method or string indexer) shown.</summary>
        public string AspectName { get; set; }

        /// <summary>Composite format for the value, e.g. "{0:0.0}"; none shows ToString().</summary>
        public string AspectToStringFormat { get; set; }

        public bool IsVisible { get; set; }
        public bool IsEditable { get; set; }
        public bool FillsFreeSpace { get; set; }
        public int MinimumWidth { get; set; }

        /// <summary>Largest width; -1 for no limit.</summary>
        public int MaximumWidth { get; set; }

        /// <summary>
        /// ToolTipText, HeaderTextAlign and CellPadding are kept as set but never read in this
        /// stub. In ObjectListView, they give the header's tool tip, align the header text and pad
        /// the cells.
        /// </summary>
        public string ToolTipText { get; set; }
        public HorizontalAlignment? HeaderTextAlign { get; set; }
        public Rectangle? CellPadding { get; set; }

        /// <summary>Gives the row's image: an index or a key into the list's SmallImageList.</summary>
        public ImageGetterDelegate ImageGetter { get; set; }

        public BaseRenderer Renderer { get; set; }

        internal int LastDisplayIndex { get; set; }

        public object GetValue(object rowObject)
        {
            if (string.IsNullOrEmpty(AspectName)) return null;
            object value = rowObject;
            foreach (string part in AspectName.Split('.'))
            {
                if (value == null) return null;
                value = Munge(value, part);
            }
            return value;
        }

        public string GetStringValue(object rowObject)
        {
            object value = GetValue(rowObject);
            if (value == null) return string.Empty;
            return string.IsNullOrEmpty(AspectToStringFormat) ? value.ToString() : string.Format(AspectToStringFormat, value);
        }

        static object Munge(object target, string name)
        {
            PropertyDescriptor pd = TypeDescriptor.GetProperties(target)[name];
            if (pd != null) return pd.GetValue(target);
            const BindingFlags flags = BindingFlags.Public | BindingFlags.Instance;
            Type t = target.GetType();
            FieldInfo f = t.GetField(name, flags);
            if (f != null) return f.GetValue(target);
            MethodInfo m = t.GetMethod(name, flags, null, Type.EmptyTypes, null);
            if (m != null) return m.Invoke(target, null);
            PropertyInfo indexer = t.GetProperty("Item", new[] { typeof(string) });
            return indexer != null ? indexer.GetValue(target, new object[] { name }) : null;
        }
    }

    public class OLVListItem : ListViewItem
    {
        public OLVListItem(object rowObject) { RowObject = rowObject; }

        public object RowObject { get; private set; }
    }

    public interface IModelFilter
    {
        bool Filter(object modelObject);
    }

    /// <summary>Keeps the rows where some shown column's text matches.</summary>
    public class TextMatchFilter : IModelFilter
    {
        enum Kind { Contains, Prefix, Regex }

        readonly ObjectListView olv;
        readonly string text;
        readonly Kind kind;
        readonly System.Text.RegularExpressions.Regex regex;

        TextMatchFilter(ObjectListView olv, string text, Kind kind)
        {
            this.olv = olv;
            this.text = text ?? string.Empty;
            this.kind = kind;
            if (kind == Kind.Regex)
            {
                try { regex = new System.Text.RegularExpressions.Regex(this.text, System.Text.RegularExpressions.RegexOptions.IgnoreCase); }
                catch (ArgumentException) { }
            }
        }

        public static TextMatchFilter Contains(ObjectListView olv, string text) { return new TextMatchFilter(olv, text, Kind.Contains); }
        public static TextMatchFilter Prefix(ObjectListView olv, string text) { return new TextMatchFilter(olv, text, Kind.Prefix); }

        /// <summary>A filter by regular expression; an invalid expression keeps every row.</summary>
        public static TextMatchFilter Regex(ObjectListView olv, string text) { return new TextMatchFilter(olv, text, Kind.Regex); }

        public bool Filter(object modelObject)
        {
            if (text.Length == 0 || (kind == Kind.Regex && regex == null)) return true;
            return olv.Columns.OfType<OLVColumn>().Any(c => FindMatches(c.GetStringValue(modelObject)).Any());
        }

        /// <summary>Start and length of each match in a cell's text.</summary>
        public IEnumerable<KeyValuePair<int, int>> FindMatches(string cellText)
        {
            if (string.IsNullOrEmpty(cellText) || text.Length == 0) yield break;
            switch (kind)
            {
                case Kind.Prefix:
                    if (cellText.StartsWith(text, StringComparison.CurrentCultureIgnoreCase)) yield return new KeyValuePair<int, int>(0, text.Length);
                    break;
                case Kind.Contains:
                    for (int i = cellText.IndexOf(text, StringComparison.CurrentCultureIgnoreCase); i >= 0;
                         i = cellText.IndexOf(text, i + text.Length, StringComparison.CurrentCultureIgnoreCase))
                        yield return new KeyValuePair<int, int>(i, text.Length);
                    break;
                default:
                    if (regex != null)
                        foreach (System.Text.RegularExpressions.Match m in regex.Matches(cellText))
                            if (m.Length > 0) yield return new KeyValuePair<int, int>(m.Index, m.Length);
                    break;
            }
        }
    }

    /// <summary>
    /// Empty in this stub: only HighlightTextRenderer draws anything, and a column with any other
    /// renderer is drawn as a plain ListView cell. In ObjectListView, BaseRenderer itself draws a
    /// cell's text and image and is the base of the other renderers.
    /// </summary>
    public class BaseRenderer { }

    /// <summary>Draws cells with the parts that the filter matches highlighted.</summary>
    public class HighlightTextRenderer : BaseRenderer
    {
        public HighlightTextRenderer(TextMatchFilter filter) { Filter = filter; }

        public TextMatchFilter Filter { get; set; }

        internal void Draw(DrawListViewSubItemEventArgs e, OLVColumn column, bool selected)
        {
            Color fore = selected ? SystemColors.HighlightText : e.Item.ForeColor;
            using (var back = new SolidBrush(selected ? SystemColors.Highlight : e.SubItem.BackColor))
                e.Graphics.FillRectangle(back, e.Bounds);
            string s = e.SubItem.Text;
            var flags = TextFormatFlags.NoPrefix | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis;
            var bounds = Rectangle.Inflate(e.Bounds, -2, 0);
            if (Filter != null && !selected)
                foreach (var m in Filter.FindMatches(s))
                {
                    int x0 = m.Key == 0 ? 0 : TextRenderer.MeasureText(e.Graphics, s.Substring(0, m.Key), e.Item.Font, bounds.Size, flags | TextFormatFlags.NoPadding).Width;
                    int w = TextRenderer.MeasureText(e.Graphics, s.Substring(m.Key, m.Value), e.Item.Font, bounds.Size, flags | TextFormatFlags.NoPadding).Width;
                    e.Graphics.FillRectangle(Brushes.Yellow, bounds.X + x0 + 3, bounds.Y + 1, w, bounds.Height - 2);
                }
            TextRenderer.DrawText(e.Graphics, s, e.Item.Font, bounds, fore, flags);
        }
    }

    /// <summary>
    /// Has no members in this stub, so a source only switches dragging on (see OnItemDrag).
    /// ObjectListView's IDragSource declares the calls that start a drag, give its allowed effects
    /// and end it.
    /// </summary>
    public interface IDragSource { }

    /// <summary>Lets the selected rows be dragged.</summary>
    public class SimpleDragSource : IDragSource { }

    /// <summary>
    /// Has no members in this stub; whether a drop is taken and how it moves the rows is decided in
    /// OnDragOver, OnDragDrop and DraggedFrom. In ObjectListView, the sink itself handles the drag
    /// events.
    /// </summary>
    public interface IDropSink { }

    /// <summary>Accepts rows dropped on the list.</summary>
    public class SimpleDropSink : IDropSink
    {
        public bool AcceptExternal { get; set; }
    }

    /// <summary>Moves the dropped rows to where they are dropped.</summary>
    public class RearrangingDropSink : SimpleDropSink
    {
        public RearrangingDropSink(bool acceptDropsFromOtherLists) { AcceptExternal = acceptDropsFromOtherLists; }
    }

    public class OlvDropEventArgs : EventArgs
    {
        /// <summary>The dragged model objects.</summary>
        public IList SourceModels { get; internal set; }

        /// <summary>The object they were dropped before, null at the end.</summary>
        public object DropTargetModel { get; internal set; }
    }

    public class ObjectListView : ListView, ISupportInitialize
    {
        public enum CellEditActivateMode { None, SingleClick, DoubleClick, F2Only }

        List<object> objects = new List<object>();
        IModelFilter modelFilter, additionalFilter;
        BaseRenderer defaultRenderer;
        IDropSink dropSink;

        public ObjectListView()
        {
            AllColumns = new List<OLVColumn>();
            View = View.Details;
            FullRowSelect = true;
            HideSelection = false;
            AlternateRowBackColor = Color.FromArgb(240, 248, 255);
        }

        public event EventHandler<OlvDropEventArgs> Dropped;

        /// <summary>Every column, shown or not; RebuildColumns shows the visible ones.</summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public List<OLVColumn> AllColumns { get; private set; }

        public bool UseFiltering { get; set; }
        public bool ShowCommandMenuOnRightClick { get; set; }
        // Options kept as set; the list draws as a plain ListView for these (no per-column filter
        // menu, sort tint, wrapped headers, sub-item check boxes or images, or in-place cell editing).
        public bool ShowFilterMenuOnRightClick { get; set; }
        public bool UseAlternatingBackColors { get; set; }
        public Color AlternateRowBackColor { get; set; }
        public bool TintSortColumn { get; set; }
        public Color SelectedColumnTint { get; set; }
        public bool HeaderWordWrap { get; set; }
        public bool UseSubItemCheckBoxes { get; set; }
        public bool RenderNonEditableCheckboxesAsDisabled { get; set; }
        public bool ShowImagesOnSubItems { get; set; }
        public bool SortGroupItemsByPrimaryColumn { get; set; }
        public CellEditActivateMode CellEditActivation { get; set; }
        public OLVColumn PrimarySortColumn { get; private set; }
        public SortOrder PrimarySortOrder { get; private set; }
        public IDragSource DragSource { get; set; }

        public IDropSink DropSink
        {
            get { return dropSink; }
            set { dropSink = value; AllowDrop = value != null; }
        }

        public IModelFilter ModelFilter
        {
            get { return modelFilter; }
            set { modelFilter = value; BuildList(); }
        }

        public IModelFilter AdditionalFilter
        {
            get { return additionalFilter; }
            set { additionalFilter = value; BuildList(); }
        }

        /// <summary>Renderer for the columns without their own; set, the list draws its cells itself.</summary>
        public BaseRenderer DefaultRenderer
        {
            get { return defaultRenderer; }
            set { defaultRenderer = value; UpdateOwnerDraw(); }
        }

        /// <summary>The model objects in the order given (rearranged by drops).</summary>
        public IEnumerable Objects
        {
            get { return objects.ToArray(); }
        }

        public IList SelectedObjects
        {
            get { return SelectedIndices.Cast<int>().Select(i => ((OLVListItem)Items[i]).RowObject).ToList(); }
            set
            {
                var wanted = new HashSet<object>(value == null ? new object[0] : value.Cast<object>());
                foreach (OLVListItem item in Items) item.Selected = wanted.Contains(item.RowObject);
            }
        }

        /// <summary>The selected object when exactly one row is selected, else null.</summary>
        public object SelectedObject
        {
            get { return SelectedIndices.Count == 1 ? ((OLVListItem)Items[SelectedIndices[0]]).RowObject : null; }
        }

        public void BeginInit() { }

        public void EndInit() { }

        public OLVColumn GetColumn(int index) { return (OLVColumn)Columns[index]; }

        /// <summary>Shows the visible columns of AllColumns, in their last display order.</summary>
        public void RebuildColumns()
        {
            BeginUpdate();
            Columns.Clear();
            var shown = AllColumns.Where(c => c.IsVisible).Select((c, i) => new { c, key = c.LastDisplayIndex < 0 ? int.MaxValue : c.LastDisplayIndex, i })
                .OrderBy(x => x.key).ThenBy(x => x.i).Select(x => x.c).ToArray();
            Columns.AddRange(shown);
            UpdateOwnerDraw();
            BuildList();
            FitFreeSpace();
            EndUpdate();
        }

        public void SetObjects(IEnumerable collection)
        {
            objects = collection == null ? new List<object>() : collection.Cast<object>().ToList();
            BuildList();
        }

        public void AddObject(object modelObject) { AddObjects(new[] { modelObject }); }

        public void AddObjects(ICollection modelObjects)
        {
            objects.AddRange(modelObjects.Cast<object>());
            BuildList();
        }

        public void RemoveObject(object modelObject) { RemoveObjects(new[] { modelObject }); }

        public void RemoveObjects(ICollection modelObjects)
        {
            foreach (object o in modelObjects)
            {
                objects.Remove(o);
                OLVListItem item = ItemOf(o);
                if (item != null) Items.Remove(item);
            }
        }

        /// <summary>Redraws the object's row from its current values.</summary>
        public void RefreshObject(object modelObject)
        {
            OLVListItem item = ItemOf(modelObject);
            if (item != null) FillItem(item);
        }

        /// <summary>Back to no columns, no objects, no sort and no filter.</summary>
        public void Reset()
        {
            BeginUpdate();
            Items.Clear();
            Columns.Clear();
            foreach (OLVColumn c in AllColumns) c.LastDisplayIndex = -1;
            AllColumns.Clear();
            objects.Clear();
            modelFilter = additionalFilter = null;
            PrimarySortColumn = null;
            PrimarySortOrder = SortOrder.None;
            EndUpdate();
        }

        /// <summary>Makes the rows again: the objects that pass the filters, in sort order; the selection is kept.</summary>
        public void BuildList()
        {
            var selected = new HashSet<object>(SelectedObjects.Cast<object>());
            IEnumerable<object> rows = objects;
            if (UseFiltering)
            {
                if (modelFilter != null) rows = rows.Where(modelFilter.Filter);
                if (additionalFilter != null) rows = rows.Where(additionalFilter.Filter);
            }
            if (PrimarySortColumn != null && PrimarySortOrder != SortOrder.None && Columns.Contains(PrimarySortColumn))
            {
                OLVColumn c = PrimarySortColumn;
                var sorted = rows.Select((o, i) => new KeyValuePair<int, object>(i, c.GetValue(o))).ToList();
                var models = rows.ToList();
                int sign = PrimarySortOrder == SortOrder.Descending ? -1 : 1;
                sorted.Sort((x, y) =>
                {
                    int r = CompareValues(x.Value, y.Value) * sign;
                    return r != 0 ? r : x.Key.CompareTo(y.Key);
                });
                rows = sorted.Select(x => models[x.Key]).ToList();
            }
            BeginUpdate();
            Items.Clear();
            foreach (object o in rows)
            {
                var item = new OLVListItem(o);
                FillItem(item);
                if (UseAlternatingBackColors && Items.Count % 2 == 1) item.BackColor = AlternateRowBackColor;
                Items.Add(item);
                if (selected.Contains(o)) item.Selected = true;
            }
            EndUpdate();
        }

        /// <summary>Sorts the rows by the column's values; a column not shown clears the sort.</summary>
        public void Sort(OLVColumn column, SortOrder order)
        {
            PrimarySortColumn = column;
            PrimarySortOrder = order;
            BuildList();
        }

        /// <summary>The column layout (shown, width, order) and sort, for RestoreState.</summary>
        public byte[] SaveState()
        {
            using (var ms = new MemoryStream())
            using (var w = new BinaryWriter(ms))
            {
                // The bytes are this stub's own layout, a marker string followed by per-column
                // records, so RestoreState accepts only what this SaveState wrote.
                w.Write("OLVSTATE1");
                w.Write(AllColumns.Count);
                foreach (OLVColumn c in AllColumns)
                {
                    bool shown = Columns.Contains(c);
                    w.Write(shown);
                    w.Write(c.Width);
                    w.Write(shown ? c.DisplayIndex : -1);
                }
                w.Write(PrimarySortColumn == null ? -1 : AllColumns.IndexOf(PrimarySortColumn));
                w.Write((int)PrimarySortOrder);
                w.Flush();
                return ms.ToArray();
            }
        }

        /// <summary>Applies a layout from SaveState; false, and no change, when it is not for these columns.</summary>
        public bool RestoreState(byte[] state)
        {
            try
            {
                using (var r = new BinaryReader(new MemoryStream(state)))
                {
                    if (r.ReadString() != "OLVSTATE1" || r.ReadInt32() != AllColumns.Count) return false;
                    var layout = AllColumns.Select(c => new { visible = r.ReadBoolean(), width = r.ReadInt32(), index = r.ReadInt32() }).ToArray();
                    int sortIndex = r.ReadInt32();
                    var order = (SortOrder)r.ReadInt32();
                    for (int i = 0; i < layout.Length; i++)
                    {
                        AllColumns[i].IsVisible = layout[i].visible;
                        AllColumns[i].Width = layout[i].width;
                        AllColumns[i].LastDisplayIndex = layout[i].index;
                    }
                    PrimarySortColumn = sortIndex >= 0 && sortIndex < AllColumns.Count ? AllColumns[sortIndex] : null;
                    PrimarySortOrder = order;
                }
            }
            catch (EndOfStreamException) { return false; }
            RebuildColumns();
            return true;
        }

        internal IEnumerable<OLVColumn> ColumnsInDisplayOrder
        {
            get { return Columns.OfType<OLVColumn>().OrderBy(c => c.DisplayIndex); }
        }

        OLVListItem ItemOf(object modelObject)
        {
            return Items.Cast<OLVListItem>().FirstOrDefault(i => Equals(i.RowObject, modelObject));
        }

        void FillItem(OLVListItem item)
        {
            item.SubItems.Clear();
            for (int i = 0; i < Columns.Count; i++)
            {
                var c = Columns[i] as OLVColumn;
                string text = c == null ? string.Empty : c.GetStringValue(item.RowObject);
                if (i == 0) item.Text = text; else item.SubItems.Add(text);
            }
            var first = Columns.Count > 0 ? Columns[0] as OLVColumn : null;
            if (first != null && first.ImageGetter != null)
            {
                object image = first.ImageGetter(item.RowObject);
                if (image is int) item.ImageIndex = (int)image;
                else if (image is string) item.ImageKey = (string)image;
            }
        }

        static int CompareValues(object a, object b)
        {
            if (a == null || b == null) return a == null ? (b == null ? 0 : -1) : 1;
            if (a.GetType() == b.GetType() && a is IComparable) return ((IComparable)a).CompareTo(b);
            return string.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase);
        }

        void UpdateOwnerDraw()
        {
            OwnerDraw = defaultRenderer != null || Columns.OfType<OLVColumn>().Any(c => c.Renderer != null);
            Invalidate();
        }

        void FitFreeSpace()
        {
            var fill = Columns.OfType<OLVColumn>().Where(c => c.FillsFreeSpace).ToList();
            if (fill.Count == 0) return;
            int free = ClientSize.Width - Columns.Cast<ColumnHeader>().Where(c => !fill.Contains(c)).Sum(c => c.Width);
            foreach (OLVColumn c in fill) c.Width = Math.Max(c.MinimumWidth, free / fill.Count);
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            FitFreeSpace();
        }

        protected override void OnColumnWidthChanged(ColumnWidthChangedEventArgs e)
        {
            var c = Columns[e.ColumnIndex] as OLVColumn;
            if (c != null && c.Width < c.MinimumWidth) c.Width = c.MinimumWidth;
            else if (c != null && c.MaximumWidth > 0 && c.Width > c.MaximumWidth) c.Width = c.MaximumWidth;
            base.OnColumnWidthChanged(e);
        }

        protected override void OnColumnClick(ColumnClickEventArgs e)
        {
            base.OnColumnClick(e);
            var c = Columns[e.Column] as OLVColumn;
            Sort(c, c == PrimarySortColumn && PrimarySortOrder == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending);
        }

        /// <summary>With ShowCommandMenuOnRightClick and no menu of its own, a right click offers the columns to show or hide.</summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button != MouseButtons.Right || !ShowCommandMenuOnRightClick || ContextMenuStrip != null || AllColumns.Count == 0) return;
            var menu = new ContextMenuStrip();
            foreach (OLVColumn c in AllColumns)
            {
                OLVColumn column = c;
                var item = new ToolStripMenuItem(c.Text) { Checked = c.IsVisible, CheckOnClick = true };
                item.CheckedChanged += (s, a) =>
                {
                    column.IsVisible = item.Checked;
                    foreach (OLVColumn shown in Columns) shown.LastDisplayIndex = shown.DisplayIndex;
                    RebuildColumns();
                };
                menu.Items.Add(item);
            }
            menu.Closed += (s, a) => BeginInvoke((Action)menu.Dispose);
            menu.Show(this, e.Location);
        }

        protected override void OnDrawColumnHeader(DrawListViewColumnHeaderEventArgs e)
        {
            e.DrawDefault = true;
            base.OnDrawColumnHeader(e);
        }

        protected override void OnDrawItem(DrawListViewItemEventArgs e)
        {
            if (View != View.Details) e.DrawDefault = true;
            base.OnDrawItem(e);
        }

        protected override void OnDrawSubItem(DrawListViewSubItemEventArgs e)
        {
            var c = Columns[e.ColumnIndex] as OLVColumn;
            var renderer = (c != null ? c.Renderer : null) ?? defaultRenderer;
            var highlight = renderer as HighlightTextRenderer;
            if (highlight == null || (e.ColumnIndex == 0 && e.Item.ImageList != null && (e.Item.ImageIndex >= 0 || !string.IsNullOrEmpty(e.Item.ImageKey))))
                e.DrawDefault = true;
            else
                highlight.Draw(e, c, e.Item.Selected);
            base.OnDrawSubItem(e);
        }

        protected override void OnItemDrag(ItemDragEventArgs e)
        {
            base.OnItemDrag(e);
            if (DragSource != null && SelectedIndices.Count > 0)
                DoDragDrop(new DataObject(typeof(OlvDropEventArgs).FullName, new object[] { this, SelectedObjects }), DragDropEffects.Move);
        }

        protected override void OnDragOver(DragEventArgs e)
        {
            base.OnDragOver(e);
            e.Effect = DraggedFrom(e) != null ? DragDropEffects.Move : DragDropEffects.None;
        }

        protected override void OnDragDrop(DragEventArgs e)
        {
            base.OnDragDrop(e);
            IList models = DraggedFrom(e);
            if (models == null) return;
            Point p = PointToClient(new Point(e.X, e.Y));
            ListViewItem target = GetItemAt(p.X, p.Y);
            object targetModel = target == null ? null : ((OLVListItem)target).RowObject;
            if (targetModel != null && p.Y > target.Bounds.Top + target.Bounds.Height / 2)
                targetModel = target.Index + 1 < Items.Count ? ((OLVListItem)Items[target.Index + 1]).RowObject : null;
            while (targetModel != null && models.Contains(targetModel))
            {
                int next = objects.IndexOf(targetModel) + 1;
                targetModel = next < objects.Count ? objects[next] : null;
            }
            foreach (object m in models) objects.Remove(m);
            int at = targetModel == null ? objects.Count : objects.IndexOf(targetModel);
            objects.InsertRange(at, models.Cast<object>().Where(m => !objects.Contains(m)));
            PrimarySortColumn = null;
            PrimarySortOrder = SortOrder.None;
            BuildList();
            SelectedObjects = models;
            if (Dropped != null) Dropped(this, new OlvDropEventArgs { SourceModels = models, DropTargetModel = targetModel });
        }

        /// <summary>The dragged models when the drop is allowed here, else null.</summary>
        IList DraggedFrom(DragEventArgs e)
        {
            // Any SimpleDropSink, not just RearrangingDropSink, makes a drop move the rows here.
            // AcceptExternal is the only setting read: false limits drops to rows dragged from
            // this same list.
            var sink = dropSink as SimpleDropSink;
            var data = e.Data.GetData(typeof(OlvDropEventArgs).FullName) as object[];
            if (sink == null || data == null || (data[0] != this && !sink.AcceptExternal)) return null;
            return (IList)data[1];
        }
    }
}
