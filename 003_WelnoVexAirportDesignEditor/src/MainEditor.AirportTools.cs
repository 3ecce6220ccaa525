/*
 * Wires the Tools menu and the map's context menu to whole-airport operations and their dialogs.
 * InitializeAirportTools loads the validator threshold and builds the menu. It also ties the
 * enabled state of the project items to G.IssueHandlerCanRun, which each project load resets
 * according to whether an airport is open. Altitude, move, rotate and clean-up read values through
 * AskNumbers and call the helper classes. They then go through airportChanged, which marks the
 * project dirty, flags the airport for compiling and redraws it. At most one ApproachEditor is
 * kept in approachEditor, and EditApproach reuses, replaces or closes it.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.IssueDataEditor;
using WelnoVex.AirportDesignEditor.Listers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.AirportDesignEditor.UserControls;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.IssueHandling;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor
{
    /// <summary>
    /// The library, validation and airport tools on the Tools menu: library analysis, the library
    /// object category, validation and the issue catalogue, apron draw steps, the selection list,
    /// the approach editor (also from the Lister and the map's context menu on an approach leg),
    /// and the airport's altitude, move, rotate and clean-up.
    /// </summary>
    public partial class MainEditor
    {
        /// <summary>
        /// The open approach editor, or null; its FormClosed handler resets it.
        /// </summary>
        private ApproachEditor approachEditor;

        partial void InitializeAirportTools()
        {
            // The validator's threshold as the issue catalogue editor saved it.
            SceneryValidator.SeverityCheckLevel = (FSIssueSeverity)G.Settings.GetValue("ISSUES", "IssueLevel", (int)SceneryValidator.SeverityCheckLevel);
            // Runs after the threshold is loaded; each catalogue record updates its own active
            // status.
            foreach (FSIssueRecord record in FSUtil.IssueCatalog.Values) record.SetActiveStatus();

            ToolStripMenuItem tools = Menu("&Tools");
            // These items are kept in a list so the handler below can enable or disable them
            // together; the items added after the separator are not toggled.
            var projectItems = new List<ToolStripItem>
            {
                new ToolStripMenuItem("Analyze &Library Objects...", null, (s, e) => ShowTool(new LibraryAnalyze())),
                new ToolStripMenuItem("Add Library Object by &Category...", null, (s, e) => AddLibraryObjectByCategory()),
                new ToolStripMenuItem("&Validate Airport...", null, (s, e) => new ValidationForm(this).Show(this)),
                new ToolStripMenuItem("Edit &Approach...", null, (s, e) => EditApproach(FSEnvironment.CurrentAirport?.Items.OfType<Approach>().FirstOrDefault())),
                new ToolStripMenuItem("Change Airport A&ltitude...", null, (s, e) => ChangeAltitude()),
                new ToolStripMenuItem("&Move Airport...", null, (s, e) => MoveAirport()),
                new ToolStripMenuItem("&Rotate Airport...", null, (s, e) => RotateAirport()),
                new ToolStripMenuItem("Clean &Up Airport", null, (s, e) => CleanUpAirport()),
            };
            tools.DropDownItems.AddRange(projectItems.ToArray());
            tools.DropDownItems.Add(new ToolStripSeparator());
            tools.DropDownItems.Add("&Issue Catalogue...", null, (s, e) => ShowTool(new IssueDataEditorForm()));
            tools.DropDownItems.Add("Apron Draw &Steps...", null, (s, e) => ShowTool(new SetApronDrawSteps()));
            tools.DropDownItems.Add("Selection Lis&t", null, (s, e) => new SelectionList().Show(this));
            // The project's tools run once a project with an airport is open.
            G.IssueHandlerCanRunChanged += canRun => projectItems.ForEach(i => i.Enabled = canRun);
            G.IssueHandlerCanRun = false;
            ProjectLoaded += (s, e) =>
            {
                // An open approach editor belongs to the previous project, so it is closed on
                // load.
                if (approachEditor != null) approachEditor.Close();
                G.IssueHandlerCanRun = FSEnvironment.CurrentAirport != null;
            };

            // The approach is found from the first selected object, which is also passed so the
            // editor selects that object's node.
            var editApproach = new ToolStripMenuItem("Edit &Approach...", null, (s, e) => EditApproach(approachOf(G.Selection.FirstSelected?.SceneryObject), G.Selection.FirstSelected?.SceneryObject));
            Canvas.ContextMenuStrip.Items.Add(editApproach);
            // The item shows only when the first selected object sits inside an approach.
            Canvas.ContextMenuStrip.Opening += (s, e) => editApproach.Visible = approachOf(G.Selection.FirstSelected?.SceneryObject) != null;
        }

        partial void EditApproach(Approach approach)
        {
            // With no item given, the editor selects the approach's root node.
            EditApproach(approach, null);
        }

        /// <summary>Opens the approach editor on the approach (the item given selected), or closes it for none.</summary>
        public void EditApproach(Approach approach, SceneryBase item)
        {
            // An editor on another approach is closed. Its FormClosed handler nulls the field, so
            // a new editor is created below. The same approach keeps its window.
            if (approachEditor != null && (approach == null || approachEditor.Approach != approach)) approachEditor.Close();
            if (approach == null) return;
            if (approachEditor == null)
            {
                approachEditor = new ApproachEditor(approach);
                approachEditor.FormClosed += (s, e) => approachEditor = null;
                approachEditor.Show(this);
            }
            // If the item is not in the tree, Select falls back to the root node.
            approachEditor.Select(item ?? approach);
        }

        /// <summary>The approach a leg, DME arc or transition belongs to.</summary>
        private static Approach approachOf(SceneryBase item)
        {
            // Walks up the parents, so a leg inside a transition inside an approach returns that
            // approach; it returns null when none is found.
            for (; item != null; item = item.Parent)
                if (item is Approach) return (Approach)item;
            return null;
        }

        /// <summary>The category picked offers its library objects; the one chosen is placed next, in that category.</summary>
        public void AddLibraryObjectByCategory()
        {
            using (var selector = new LibObjCategorySelector { StartPosition = FormStartPosition.CenterParent })
                selector.ShowDialog(this);
            // The category chosen is read back from G.SelectedCategory after the dialog closes.
            if (G.SelectedCategory.Length == 0) return;
            string category = G.SelectedCategory;
            FSLibraryObjectRecord[] records = G.SyritiaObjectDictionary.Values.Where(r => r.Category == category).ToArray();
            // A category with no records offers every record instead.
            if (records.Length == 0) records = G.SyritiaObjectDictionary.Values.ToArray();
            // Records without a name are listed by their GUID.
            FSLibraryObjectRecord chosen = Pick("Library Object: " + category, records, r => string.IsNullOrEmpty(r.Name) ? r.GUID.ToString() : r.Name);
            if (chosen == null) return;
            startAdding("Library Object");
            // Placing is deferred: add mode starts, and the chosen record is built at the point p
            // passed later.
            addLibraryObject = p => NewLibraryObject(chosen, p, category);
        }

        public static SceneryObject NewLibraryObject(FSLibraryObjectRecord record, FSPoint at, string category)
        {
            // The cast below requires the placement's first item to be a LibraryObject, which
            // receives the category.
            SceneryObject placed = NewLibraryObject(record, at);
            ((LibraryObject)placed.Items[0]).Category = category;
            return placed;
        }

        public void ChangeAltitude()
        {
            // One box, prefilled with the current altitude; cancelling leaves the airport
            // unchanged.
            double[] value = AskNumbers("Change Airport Altitude", new[] { "Altitude (m)" }, new[] { FSEnvironment.CurrentAirport.Altitude });
            if (value == null) return;
            AirportUtilities.ChangeAirportAltitude(value[0]);
            // Invariant culture, so 12.5 shows as "12.5" whatever the user's locale.
            airportChanged("Airport altitude " + value[0].ToString(CultureInfo.InvariantCulture) + " m");
        }

        public void MoveAirport()
        {
            Airport airport = FSEnvironment.CurrentAirport;
            double[] value = AskNumbers("Move Airport", new[] { "New latitude", "New longitude" }, new[] { airport.Latitude, airport.Longitude });
            if (value == null) return;
            // The first box is the new latitude and the second the new longitude.
            U.MoveAirport(airport, new FSPoint(value[0], value[1]));
            airportChanged("Airport moved");
        }

        public void RotateAirport()
        {
            double[] value = AskNumbers("Rotate Airport", new[] { "Angle (degrees clockwise)" }, new[] { 0.0 });
            if (value == null) return;
            Airport airport = FSEnvironment.CurrentAirport;
            // The whole scenery file is rotated about the airport's reference point; the box
            // starts at 0.
            U.RotateAirport(FSEnvironment.SceneryFile, value[0], new FSPoint(airport.Latitude, airport.Longitude));
            airportChanged("Airport rotated by " + value[0].ToString(CultureInfo.InvariantCulture) + " degrees");
        }

        /// <summary>Removes aprons of fewer than three points, edge lights and fences of fewer than two, and jetways with no parking.</summary>
        public void CleanUpAirport()
        {
            Airport airport = FSEnvironment.CurrentAirport;
            // Counts the airport's direct items plus the lights inside each edge-light collection.
            // For example, 40 items and two collections of 10 lights give 60. The number removed
            // is the count before minus the count after.
            Func<int> count = () => airport.Items.Count + airport.Items.OfType<ApronEdgeLightCollection>().Sum(l => l.Items.Count);
            int before = count();
            U.CleanAprons(airport);
            // Each edge-light collection is cleaned on its own.
            foreach (ApronEdgeLightCollection lights in airport.Items.OfType<ApronEdgeLightCollection>()) U.CleanEdgeLights(lights);
            U.CleanFences(airport);
            U.RemoveInvalidJetways(airport);
            airportChanged("Clean up removed " + (before - count()) + " objects");
        }

        private void airportChanged(string status)
        {
            // Every whole-airport edit ends here, so the change is saved and compiled with the
            // project.
            G.ProjectIsDirty = true;
            G.CurrentProjectSettings.CompileAirport = true;
            ShowAirport();
            ShowStatus(status);
        }

        /// <summary>Selects the shape on the map and puts it in the middle.</summary>
        public void SelectOnMap(SYRITIAShapeBase shape)
        {
            // The selection is cleared even when there is no shape, so a fault without a shape
            // leaves nothing selected.
            G.Selection.ClearAll();
            if (shape == null || shape.SceneryObject == null) return;
            G.Selection.Add(shape);
            RectangleF bounds = shape.GlobalBounds;
            float zoom = Canvas.Camera.ViewScale;
            // Keeps the zoom and shifts the view so the centre of the bounds lands at the centre
            // of the canvas. With zoom 2, a canvas 800 wide and a bounds centre at x 100, the
            // offset is 400 - 200 = 200.
            Canvas.Camera.ViewMatrix = new System.Drawing.Drawing2D.Matrix(zoom, 0, 0, zoom,
                Canvas.Width / 2f - zoom * (bounds.X + bounds.Width / 2), Canvas.Height / 2f - zoom * (bounds.Y + bounds.Height / 2));
        }

        /// <summary>The plainest dialog for numbers: one box a value; null when cancelled.</summary>
        public double[] AskNumbers(string title, string[] labels, double[] values)
        {
            // Each row adds 28 pixels of height, so two labels give 101.
            using (var dialog = new Form { Text = title, FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterParent,
                MinimizeBox = false, MaximizeBox = false, ClientSize = new Size(320, 45 + 28 * labels.Length) })
            {
                var boxes = labels.Select((l, i) =>
                {
                    dialog.Controls.Add(new Label { Text = l, Left = 10, Top = 13 + 28 * i, Width = 140 });
                    // "R" writes a value that parses back to the same double.
                    var box = new TextBox { Left = 155, Top = 10 + 28 * i, Width = 155, Text = values[i].ToString("R", CultureInfo.InvariantCulture) };
                    dialog.Controls.Add(box);
                    return box;
                }).ToArray();
                var ok = new Button { Text = "OK", Left = 150, Top = 12 + 28 * labels.Length };
                var cancel = new Button { Text = "Cancel", Left = 235, Top = ok.Top, DialogResult = DialogResult.Cancel };
                double[] result = new double[labels.Length];
                ok.Click += (s, e) =>
                {
                    // All stops at the first box that fails and shows the message, keeping the
                    // dialog open; a later OK parses every box again, so the returned result is
                    // complete.
                    if (boxes.Select((b, i) => double.TryParse(b.Text, NumberStyles.Float, CultureInfo.InvariantCulture, out result[i])).All(x => x))
                        dialog.DialogResult = DialogResult.OK;
                    else MessageBox.Show(dialog, "Enter a number in each box.", title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                };
                dialog.Controls.AddRange(new Control[] { ok, cancel });
                dialog.AcceptButton = ok;
                dialog.CancelButton = cancel;
                return dialog.ShowDialog(this) == DialogResult.OK ? result : null;
            }
        }

        /// <summary>One item picked from a list; null when cancelled.</summary>
        public T Pick<T>(string title, IEnumerable<T> items, Func<T, string> text) where T : class
        {
            using (var dialog = new Form { Text = title, StartPosition = FormStartPosition.CenterParent, ClientSize = new Size(300, 320), MinimizeBox = false, MaximizeBox = false })
            {
                var list = new ListBox { Dock = DockStyle.Fill };
                // Each row holds its text and its item; DisplayMember "Key" shows the text.
                foreach (T item in items) list.Items.Add(new KeyValuePair<string, T>(text(item), item));
                list.DisplayMember = "Key";
                // OK, a double-click or Enter closes with OK, but null is still returned when no
                // row is selected.
                var ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
                list.DoubleClick += (s, e) => dialog.DialogResult = DialogResult.OK;
                dialog.Controls.Add(list);
                dialog.Controls.Add(ok);
                dialog.AcceptButton = ok;
                return dialog.ShowDialog(this) == DialogResult.OK && list.SelectedItem != null ? ((KeyValuePair<string, T>)list.SelectedItem).Value : null;
            }
        }

        /// <summary>
        /// The validator's faults of the open airport: picking one selects its object on the map and
        /// shows the properties its catalogue entry names, which only the Pro edition may edit.
        /// </summary>
        public class ValidationForm : Form
        {
            private readonly MainEditor editor;
            private readonly ListBox faultList = new ListBox { Dock = DockStyle.Fill, HorizontalScrollbar = true, FormattingEnabled = true };
            private readonly FaultPropertyGrid grid = new FaultPropertyGrid { Dock = DockStyle.Bottom, Height = 140 };

            public ValidationForm(MainEditor editor)
            {
                this.editor = editor;
                Text = "Validate Airport";
                ClientSize = new Size(360, 380);
                // Beside the map's middle, where the fault's object is shown.
                StartPosition = FormStartPosition.Manual;
                // Width is the form's width after ClientSize has been set.
                Location = new Point(editor.Right - Width - 30, editor.Top + 80);
                grid.Initialize();
                // Without a Pro key the grid is disabled, so it shows the fault's properties but
                // cannot edit them.
                grid.Enabled = G.ProKeyActive;
                var run = new Button { Text = "Validate", Dock = DockStyle.Top };
                run.Click += (s, e) => Run();
                // Each row shows the fault's type and its description.
                faultList.Format += (s, e) => e.Value = ((SYRITIAFault)e.ListItem).FaultType + ": " + ((SYRITIAFault)e.ListItem).Description;
                faultList.SelectedIndexChanged += (s, e) => ShowFault(faultList.SelectedItem as SYRITIAFault);
                Controls.Add(faultList);
                Controls.Add(grid);
                Controls.Add(run);
                // Runs once on opening, so the list is filled at once; the button runs the
                // validator again.
                Run();
            }

            public List<SYRITIAFault> Faults { get; private set; }

            public void Run()
            {
                // Defaults are 1.0, 10.0 and false when the settings have no values.
                var settings = new FaultSettingEventArgs
                {
                    OverlapDistance = (float)G.Settings.GetValue("ISSUES", "OverlapDistance", 1.0),
                    OpenLinkDistance = (float)G.Settings.GetValue("ISSUES", "OpenLinkDistance", 10.0),
                    IgnoreParallels = G.Settings.GetValue("ISSUES", "IgnoreParallels", false),
                };
                Faults = SYRITIAValidator.Validate(FSEnvironment.CurrentAirport, settings);
                faultList.Items.Clear();
                faultList.Items.AddRange(Faults.ToArray());
                Text = "Validate Airport: " + Faults.Count + " faults";
            }

            public void ShowFault(SYRITIAFault fault)
            {
                if (fault == null) return;
                editor.SelectOnMap(fault.CurrentShape);
                FSIssueRecord record;
                // A fault type missing from the catalogue gets a new record built from its type,
                // so the grid still has an issue to show.
                if (!FSUtil.IssueCatalog.TryGetValue(fault.FaultType, out record)) record = new FSIssueRecord(fault.FaultType);
                grid.FaultChanged(new FSIssue(record, fault.SceneryObject));
            }
        }

        /// <summary>An approach's items in a tree, the one picked edited in the ApproachPropertyGrid; edits go into the model at once.</summary>
        public class ApproachEditor : Form
        {
            private readonly TreeView tree = new TreeView { Dock = DockStyle.Left, Width = 200, HideSelection = false };
            private readonly ApproachPropertyGrid grid = new ApproachPropertyGrid { Dock = DockStyle.Fill };

            public ApproachEditor(Approach approach)
            {
                Approach = approach;
                Text = "Approach " + approach.Name;
                ClientSize = new Size(560, 420);
                // The root is tagged with the approach, so selecting it edits the approach itself.
                TreeNode root = tree.Nodes.Add(approach.ApproachType + " " + approach.Name);
                root.Tag = approach;
                addItems(root, approach);
                tree.ExpandAll();
                // Each selection reinitializes the grid on the node's tagged item.
                tree.AfterSelect += (s, e) => grid.Initialize((SceneryBase)e.Node.Tag);
                Controls.Add(grid);
                Controls.Add(tree);
            }

            public Approach Approach { get; private set; }

            private static void addItems(TreeNode parent, SceneryBase item)
            {
                foreach (SceneryBase child in item.Items)
                {
                    // Legs that are not DME arcs show their leg type; all other items show only
                    // their type.
                    string name = child is Flightsim.Scenery.SceneryElement.Leg && !(child is Flightsim.Scenery.SceneryElement.DMEArc)
                        ? child.Type + " " + ((Flightsim.Scenery.SceneryElement.Leg)child).LegType : child.Type.ToString();
                    TreeNode node = parent.Nodes.Add(name);
                    node.Tag = child;
                    addItems(node, child);
                }
            }

            public void Select(SceneryBase item)
            {
                Func<TreeNodeCollection, TreeNode> find = null;
                // Assigned null first so the lambda can call itself. It searches depth-first and
                // returns the first node whose Tag is this same object.
                find = nodes => nodes.Cast<TreeNode>().Select(n => n.Tag == item ? n : find(n.Nodes)).FirstOrDefault(n => n != null);
                // Falls back to the root when the item is not in the tree.
                tree.SelectedNode = find(tree.Nodes) ?? tree.Nodes[0];
            }
        }
    }
}
