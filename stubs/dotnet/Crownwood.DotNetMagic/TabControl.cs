// Stand-in for the Crownwood DotNetMagic tab control: pages (Panels with a Title) shown one at a
// time under a strip of tab buttons; any control may also be added to it directly.
using System;
using System.Collections.ObjectModel;
using System.Windows.Forms;

namespace Crownwood.Magic.Controls
{
    public class TabPage : Panel
    {
        string title = string.Empty;

        public TabPage() { Dock = DockStyle.Fill; }

        /// <summary>Text of the page's tab.</summary>
        public string Title
        {
            get { return title; }
            set { title = value ?? string.Empty; var tc = Parent as TabControl; if (tc != null) tc.RefreshTabs(); }
        }

        /// <summary>Whether this is the shown page (kept by the owning control).</summary>
        public bool Selected { get; set; }
    }

    public class TabControl : Panel
    {
        public enum VisualAppearance { MultiDocument, MultiForm, MultiBox }

        public enum HideTabsModes { ShowAlways, HideAlways, HideUsingLogic, HideWithoutMouse }

        readonly ToolStrip strip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.Top };
        HideTabsModes hideTabsMode;
        TabPage selected;
        TabPage pending;

        public TabControl()
        {
            TabPages = new TabPageCollection(this);
            Controls.Add(strip);
        }

        public event EventHandler SelectionChanged;

        public TabPageCollection TabPages { get; private set; }

        /// <summary>
        /// Stored only: this stub draws every appearance the same way, while the library's control
        /// changes how its tabs and pages are drawn to match the appearance.
        /// </summary>
        public VisualAppearance Appearance { get; set; }

        public HideTabsModes HideTabsMode
        {
            get { return hideTabsMode; }
            set { hideTabsMode = value; RefreshTabs(); }
        }

        /// <summary>Tabs above the pages when true, below them when false.</summary>
        public bool PositionTop
        {
            get { return strip.Dock == DockStyle.Top; }
            set { strip.Dock = value ? DockStyle.Top : DockStyle.Bottom; }
        }

        public TabPage SelectedTab
        {
            get { return selected; }
            set
            {
                if (value != null && !TabPages.Contains(value)) { pending = value; return; }
                if (value == selected) return;
                selected = value;
                foreach (TabPage p in TabPages)
                {
                    p.Selected = p == value;
                    p.Visible = p == value;
                }
                if (value != null) value.BringToFront();
                RefreshTabs();
                if (SelectionChanged != null) SelectionChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>Index of the shown page, -1 for none; an index beyond the pages is ignored.</summary>
        public int SelectedIndex
        {
            get { return selected == null ? -1 : TabPages.IndexOf(selected); }
            set { if (value >= -1 && value < TabPages.Count) SelectedTab = value < 0 ? null : TabPages[value]; }
        }

        internal void RefreshTabs()
        {
            strip.Items.Clear();
            foreach (TabPage p in TabPages)
            {
                TabPage page = p;
                var b = new ToolStripButton(p.Title.Length > 0 ? p.Title : p.Text) { Checked = p == selected };
                b.Click += (s, e) => SelectedTab = page;
                strip.Items.Add(b);
            }
            // HideWithoutMouse leaves the tabs shown at all times in this stub, while the library
            // hides them whenever the mouse is not over the control.
            strip.Visible = hideTabsMode != HideTabsModes.HideAlways && !(hideTabsMode == HideTabsModes.HideUsingLogic && TabPages.Count < 2);
        }

        internal void PageAdded(TabPage page)
        {
            page.Visible = false;
            page.Selected = false;
            Controls.Add(page);
            page.BringToFront();
            if (selected == null || page == pending)
            {
                if (page == pending) pending = null;
                SelectedTab = page;
            }
            else { selected.BringToFront(); RefreshTabs(); }
        }

        internal void PageRemoved(TabPage page)
        {
            Controls.Remove(page);
            if (page == selected) { selected = null; SelectedTab = TabPages.Count > 0 ? TabPages[0] : null; }
            RefreshTabs();
        }

        public class TabPageCollection : Collection<TabPage>
        {
            readonly TabControl owner;

            internal TabPageCollection(TabControl owner) { this.owner = owner; }

            public void AddRange(TabPage[] pages) { foreach (TabPage p in pages) Add(p); }

            protected override void InsertItem(int index, TabPage item)
            {
                if (item == null || Contains(item)) return;
                base.InsertItem(index, item);
                owner.PageAdded(item);
            }

            protected override void RemoveItem(int index)
            {
                TabPage p = this[index];
                base.RemoveItem(index);
                owner.PageRemoved(p);
            }

            protected override void ClearItems()
            {
                var pages = new TabPage[Count];
                CopyTo(pages, 0);
                base.ClearItems();
                foreach (TabPage p in pages) owner.PageRemoved(p);
            }

            protected override void SetItem(int index, TabPage item)
            {
                RemoveItem(index);
                InsertItem(index, item);
            }
        }
    }
}
