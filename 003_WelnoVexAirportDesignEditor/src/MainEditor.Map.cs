using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Nodes;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.EventHandlers;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Interfaces;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.AirportDesignEditor.UndoRedo;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor
{
    /// <summary>
    /// The map: a canvas in the map area showing the open airport through G.Layers, in metres from
    /// G.ReferencePoint (the airport reference point) as CoordinateTransforms places the shapes.
    /// Zoom (wheel, + and -), pan (right or middle button drag, arrow keys), the pointer's
    /// coordinates in the status bar, the modes, selection, drag to move, delete, undo and redo,
    /// and the layers shown or hidden (View > Layers).
    /// </summary>
    public partial class MainEditor
    {
        private readonly ToolStripStatusLabel mouseLabel = new ToolStripStatusLabel();
        private Shape shapeUtilities;
        private PNode arpNode;

        /// <summary>The map's canvas.</summary>
        public PCanvas Canvas { get; private set; }

        partial void InitializeMap()
        {
            Canvas = new PCanvas { Dock = DockStyle.Fill, BackColor = MapArea.BackColor };
            MapArea.Controls.Add(Canvas);
            G.Layers = new SYRITIALayerCollection(Canvas, Canvas.Camera, 100, Path.Combine(FSEnvironment.VersionFolder, "layers.dat"));
            G.Layers.Initialize();
            shapeUtilities = new Shape(G.TaxiNameList);
            if (G.Fonts == null)
            {
                // The runway idents' font: a bold sans-serif font of the system's.
                G.Fonts = new System.Drawing.Text.PrivateFontCollection();
                string font = new[] { Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "arialbd.ttf"),
                    "/usr/share/fonts/truetype/dejavu/DejaVuSans-Bold.ttf" }.FirstOrDefault(File.Exists);
                if (font != null) G.Fonts.AddFontFile(font);
            }
            Canvas.AddInputEventListener(new MapInputHandler(this));
            // The map's context menu: Edit opens the properties dialog on the selection (not after a pan).
            Canvas.ContextMenuStrip = new ContextMenuStrip();
            Canvas.ContextMenuStrip.Items.Add("&Edit", null, (s, e) => EditSelection());
            Canvas.ContextMenuStrip.Opening += (s, e) => e.Cancel = mapPanned || !G.Selection.GotSelected;
            statusBar.Items.Add(mouseLabel);

            ToolStripMenuItem edit = Menu("&Edit");
            var undo = new ToolStripMenuItem("&Undo", null, (s, e) => UndoMap()) { ShortcutKeys = Keys.Control | Keys.Z };
            var redo = new ToolStripMenuItem("&Redo", null, (s, e) => RedoMap()) { ShortcutKeys = Keys.Control | Keys.Y };
            edit.DropDownItems.AddRange(new ToolStripItem[] { undo, redo,
                new ToolStripMenuItem("&Delete", null, (s, e) => DeleteSelection()) { ShortcutKeyDisplayString = "Del" } });
            edit.DropDownOpening += (s, e) => { undo.Enabled = G.UndoRedoManager.CanUndo; redo.Enabled = G.UndoRedoManager.CanRedo; };

            ToolStripMenuItem view = Menu("&View");
            view.DropDownItems.Add(new ToolStripMenuItem("Zoom &In", null, (s, e) => ZoomMap(1.25f)) { ShortcutKeyDisplayString = "+" });
            view.DropDownItems.Add(new ToolStripMenuItem("Zoom &Out", null, (s, e) => ZoomMap(0.8f)) { ShortcutKeyDisplayString = "-" });
            view.DropDownItems.Add("Zoom to &Airport", null, (s, e) => CenterMap(G.AirportZoom));
            var layers = new ToolStripMenuItem("&Layers");
            // One entry per drawing layer, named by the kinds of shape that layers.dat puts there.
            foreach (var layer in G.LayerRecords.Values.GroupBy(r => r.DefaultLayer).OrderBy(g => g.Key))
            {
                ShapeType type = U.ParseEnum<ShapeType>(layer.First().Key);
                var item = new ToolStripMenuItem(string.Join(", ", layer.Select(r => r.Key))) { Checked = true, CheckOnClick = true, Tag = type };
                item.CheckedChanged += (s, e) => G.Layers.GetLayer(new SYRITIAShapeBase { ShapeType = type }).Visible = item.Checked;
                layers.DropDownItems.Add(item);
            }
            view.DropDownItems.Add(layers);

            ToolStripMenuItem mode = Menu("&Mode");
            foreach (ModeType type in Enum.GetValues(typeof(ModeType)))
            {
                ModeType value = type;
                // A mode picked ends what the Objects menu was adding.
                mode.DropDownItems.Add(new ToolStripMenuItem(value.ToString(), null, (s, e) => { stopDrawing(); addKind = null; G.CurrentMode = value; }) { Tag = value });
            }
            mode.DropDownOpening += (s, e) =>
            {
                foreach (ToolStripMenuItem item in mode.DropDownItems.OfType<ToolStripMenuItem>().Where(i => i.Tag is ModeType))
                    item.Checked = (ModeType)item.Tag == G.CurrentMode;
            };

            ProjectLoaded += (s, e) =>
            {
                ShowAirport();
                // The layers start again with a new project: hidden ones stay hidden.
                foreach (ToolStripMenuItem item in layers.DropDownItems)
                    G.Layers.GetLayer(new SYRITIAShapeBase { ShapeType = (ShapeType)item.Tag }).Visible = item.Checked;
            };
        }

        /// <summary>Draws the open project: each object through its shape, and the airport reference point.</summary>
        public void ShowAirport()
        {
            G.Selection.ClearAll();
            G.UndoRedoManager.Clear();
            G.Group = new StateGroup();
            G.Layers.ClearAll();
            G.Layers.Initialize();
            Airport airport = FSEnvironment.CurrentAirport;
            if (airport == null) return;
            G.ReferencePoint = new FSPoint(airport.Latitude, airport.Longitude);
            G.ReferenceOffset = PointF.Empty;
            G.LoadingProject = true;
            try
            {
                createShapes(FSEnvironment.SceneryFile);
            }
            finally
            {
                G.LoadingProject = false;
            }
            PLayer arpLayer = G.Layers.GetLayer(new SYRITIAShapeBase { ShapeType = ShapeType.Airport });
            arpNode = new SYRITIACircle(40, Brushes.White, new Pen(Color.Red, 0)) { Pickable = false };
            arpNode.AddChild(new PPath { Pen = new Pen(Color.Red, 0) });
            ((PPath)arpNode.AllNodes[1]).AddLine(-30, 0, 30, 0);
            ((PPath)arpNode.AllNodes[1]).AddLine(0, -30, 0, 30);
            arpNode.Offset = CoordinateTransforms.CoordinatesToOffsetXY(airport, FSEnvironment.CoordMathMethod);
            arpLayer.AddChild(arpNode);
            if (G.ArpDrawProperties.ShowBoundingRadius)
                arpNode.AddChild(new SYRITIACircle(2 * U.AirportBoundingRadius(airport), null, new Pen(Color.Red, 0)) { Pickable = false });
            CenterMap(G.CurrentZoom);
        }

        /// <summary>Creates the shape of each object in the tree, as DrawingServices builds them.</summary>
        private static void createShapes(SceneryBase node)
        {
            // A vertex-drawn shape has made its vertices' shapes itself.
            if (node.Tag is IVertexBasedShape) return;
            foreach (SceneryBase item in node.Items.ToList())
            {
                DrawingServices.CreateShape(item);
                createShapes(item);
            }
        }

        /// <summary>Puts the airport reference point in the middle of the map at the zoom given.</summary>
        public void CenterMap(float zoom)
        {
            PointF arp = arpNode?.Offset ?? PointF.Empty;
            Canvas.Camera.ViewMatrix = new System.Drawing.Drawing2D.Matrix(zoom, 0, 0, zoom,
                Canvas.Width / 2f - zoom * arp.X, Canvas.Height / 2f - zoom * arp.Y);
            zoomChanged();
        }

        /// <summary>Zooms by the factor about the middle of the map.</summary>
        public void ZoomMap(float factor)
        {
            Canvas.Camera.ViewScale *= factor;
            zoomChanged();
        }

        private void zoomChanged()
        {
            G.CurrentZoom = Canvas.Camera.ViewScale;
            foreach (SYRITIAShapeBase shape in U.GetSyritiaNodeList(FSEnvironment.SceneryFile))
                shape.Visible = !shape.HideWhenSmall();
        }

        /// <summary>Pans the map by a distance in screen pixels.</summary>
        public void PanMap(float dx, float dy)
        {
            float scale = Canvas.Camera.ViewScale;
            Canvas.Camera.TranslateViewBy(dx / scale, dy / scale);
        }

        /// <summary>Deletes the selected objects through Shape.DeleteObject, as one undo step.</summary>
        public void DeleteSelection()
        {
            if (!G.Selection.GotSelected) return;
            var shapes = G.Selection.Items.ToList();
            G.Selection.ClearAll();
            G.Group = new StateGroup();
            foreach (SYRITIAShapeBase shape in shapes) shapeUtilities.DeleteObject(shape);
            finishAction();
        }

        private bool mapPanned;

        /// <summary>Opens the properties dialog on the selected object through Shape.Edit, as one undo step (an approach's leg: the approach editor).</summary>
        public void EditSelection()
        {
            SYRITIAShapeBase shape = G.Selection.FirstSelected;
            if (shape == null || G.PropertyDialog == null) return;
            // An approach's leg opens the approach editor on it, as its own "Edit Approach..." does.
            var approach = approachOf(shape.SceneryObject);
            if (approach != null) { EditApproach(approach, shape.SceneryObject); return; }
            G.PropertyDialog.Owner = this;
            StateGroup group = G.Group = new StateGroup();
            // A ground polygon or line opens part 001's editor, as the Lister's GP Objects list
            // does; a cancel records nothing.
            if (shape is ICustomGroundShape)
            {
                shape.Do(true);
                group.AddItem(new ObjectState(shape, SYRITIAStateType.Update));
                if (!((ICustomGroundShape)shape).EditProperties()) G.Group = new StateGroup();
            }
            else shapeUtilities.Edit(shape, ref group);
            finishAction();
        }

        public void UndoMap()
        {
            G.Selection.ClearAll();
            G.UndoRedoManager.Undo();
            G.ProjectIsDirty = true;
        }

        public void RedoMap()
        {
            G.Selection.ClearAll();
            G.UndoRedoManager.Redo();
            G.ProjectIsDirty = true;
        }

        private static void finishAction()
        {
            if (G.Group.Items.Count > 0) G.ProjectIsDirty = true;
            G.UndoRedoManager.Do(G.Group);
            G.Group = new StateGroup();
        }

        /// <summary>The object's shape that the node belongs to, or null for the empty map.</summary>
        private static SYRITIAShapeBase shapeOf(PNode node)
        {
            for (; node != null; node = node.Parent)
            {
                var shape = node as SYRITIAShapeBase;
                if (shape != null && shape.SceneryObject != null) return shape;
            }
            return null;
        }

        /// <summary>
        /// The map's mouse and keys. In Pointer mode a left press picks (Shift or Ctrl adds),
        /// a drag from a selected shape moves the selection, a drag from the empty map draws the
        /// rubber band; the other buttons pan in every mode.
        /// </summary>
        private class MapInputHandler : PDragSequenceEventHandler
        {
            private readonly MainEditor editor;
            private SYRITIAShapeBase pressed;
            private bool panning;
            private PointF lastCanvas;
            private SizeF total;
            private PPath band;

            public MapInputHandler(MainEditor editor)
            {
                this.editor = editor;
            }

            public override void OnMouseMove(object sender, PInputEventArgs e)
            {
                showMouse(e);
            }

            private void showMouse(PInputEventArgs e)
            {
                G.MousePositionPoint = e.Position;
                G.MouseCoordinates = U.GetCurrentMouseCoordinates(e);
                editor.mouseLabel.Text = G.MouseCoordinates.Latitude.Value + "  " + G.MouseCoordinates.Longitude.Value;
            }

            public override void OnMouseDown(object sender, PInputEventArgs e)
            {
                base.OnMouseDown(sender, e);
                G.InputEventArgs = e;
                pressed = null;
                lastCanvas = e.CanvasPosition;
                panning = e.Button != MouseButtons.Left;
                editor.mapPanned = false;
                // While an object is being added, the press neither selects nor starts a drag.
                if (panning || G.CurrentMode != ModeType.Pointer || editor.addKind != null) return;
                pressed = shapeOf(e.PickedNode);
                bool add = (e.Modifiers & (Keys.Shift | Keys.Control)) != 0;
                // A vertex or handle of the selected shape reshapes it; Ctrl+Click on its edge adds a vertex there,
                // another press on an edge is one on its shape.
                if ((pressed is SYRITIAVertex || pressed is SYRITIAHandle) && pressed.Parent.IsSelected) return;
                if (pressed is SYRITIAEdge && (e.Modifiers & Keys.Control) != 0 && U.CanEdit(pressed.Parent.SceneryObject))
                {
                    G.Group = new StateGroup();
                    pressed.Parent.Do(true);
                    G.Group.AddItem(new ObjectState(pressed.Parent, SYRITIAStateType.Update));
                    ((IVertexBasedShape)pressed.Parent).InsertVertex((SYRITIAEdge)pressed, e);
                    finishAction();
                    pressed = null;
                    return;
                }
                if (pressed is SYRITIAEdge) pressed = pressed.Parent;
                if (pressed == null)
                {
                    if (!add) G.Selection.ClearAll();
                }
                else if (add || !pressed.IsSelected)
                {
                    G.Selection.Click(pressed, add);
                    if (!pressed.IsSelected) pressed = null;
                }
            }

            public override void OnDoubleClick(object sender, PInputEventArgs e)
            {
                if (e.Button == MouseButtons.Left && G.CurrentMode == ModeType.Pointer && shapeOf(e.PickedNode)?.IsSelected == true) editor.EditSelection();
            }

            protected override void OnStartDrag(object sender, PInputEventArgs e)
            {
                editor.mapPanned = panning;
                if (panning || G.CurrentMode != ModeType.Pointer || editor.addKind != null) return;
                if (pressed == null)
                {
                    band = new PPath { Brush = null, Pen = new Pen(Color.Black) { DashStyle = System.Drawing.Drawing2D.DashStyle.Dash }, Pickable = false };
                    e.Camera.AddChild(band);
                    return;
                }
                if (!pressed.IsDraggable) return;
                G.Group = new StateGroup();
                total = SizeF.Empty;
                // A vertex moves alone and a handle turns its shape, each undone through the shape it belongs to.
                bool reshape = pressed is SYRITIAVertex || pressed is SYRITIAHandle;
                G.RotatingObject = pressed is SYRITIAHandle ? pressed.Parent : null;
                foreach (SYRITIAShapeBase shape in (reshape ? new[] { pressed } : G.Selection.Items.ToArray()).Where(s => s.IsDraggable && U.CanEdit((reshape ? s.Parent : s).SceneryObject)))
                {
                    (reshape ? shape.Parent : shape).Do(true);
                    G.Group.AddItem(new ObjectState(reshape ? shape.Parent : shape, SYRITIAStateType.Update));
                    shape.StartDrag(e);
                    DragList.Add(shape);
                }
                G.DragStatus = G.RotatingObject != null ? SYRITIADragStatus.Rotating : SYRITIADragStatus.Dragging;
            }

            protected override void OnDrag(object sender, PInputEventArgs e)
            {
                showMouse(e);
                if (panning)
                {
                    editor.PanMap(e.CanvasPosition.X - lastCanvas.X, e.CanvasPosition.Y - lastCanvas.Y);
                    lastCanvas = e.CanvasPosition;
                }
                else if (band != null)
                {
                    PointF start = lastCanvas, end = e.CanvasPosition;
                    band.Reset();
                    band.AddRectangle(Math.Min(start.X, end.X), Math.Min(start.Y, end.Y), Math.Abs(end.X - start.X), Math.Abs(end.Y - start.Y));
                }
                else if (G.RotatingObject != null && DragList.Count > 0)
                {
                    // The heading turns by the angle the pointer turns about the object's position.
                    SYRITIAShapeBase turned = G.RotatingObject;
                    PointF previous = new PointF(e.Position.X - e.Delta.Width, e.Position.Y - e.Delta.Height);
                    turned.SceneryObject.Heading = FSMath.BoxBearing(turned.SceneryObject.Heading + FSMath.BearingBetweenPoints2D(turned.Offset, e.Position) - FSMath.BearingBetweenPoints2D(turned.Offset, previous));
                    turned.Draw(turned.LastState);
                }
                else if (DragList.Count > 0)
                {
                    total += e.Delta;
                    foreach (SYRITIAShapeBase shape in DragList.List)
                        if (!(shape is IVertexBasedShape)) shape.OffsetBy(e.Delta.Width, e.Delta.Height);
                }
            }

            protected override void OnEndDrag(object sender, PInputEventArgs e)
            {
                if (band != null)
                {
                    e.Camera.RemoveChild(band);
                    band = null;
                    PointF a = MousePressedPosition, b = e.Position;
                    G.Selection.AddWithin(RectangleF.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y)),
                        U.GetSyritiaNodeList(FSEnvironment.SceneryFile));
                }
                if (DragList.Count == 0) return;
                foreach (SYRITIAShapeBase shape in DragList.List)
                {
                    if (shape is IVertexBasedShape) shape.EndDrag(total);
                    shape.EndDrag();
                }
                DragList.Clear();
                G.RotatingObject = null;
                G.DragStatus = SYRITIADragStatus.NotDragging;
                finishAction();
            }

            public override void OnMouseWheel(object sender, PInputEventArgs e)
            {
                e.Camera.ScaleViewBy(e.WheelDelta > 0 ? 1.25f : 0.8f, e.Position.X, e.Position.Y);
                editor.zoomChanged();
            }

            public override void OnKeyDown(object sender, PInputEventArgs e)
            {
                e.Handled = true;
                switch (e.KeyCode)
                {
                    case Keys.Delete: editor.DeleteSelection(); break;
                    case Keys.Add: case Keys.Oemplus: case Keys.PageUp: editor.ZoomMap(1.25f); break;
                    case Keys.Subtract: case Keys.OemMinus: case Keys.PageDown: editor.ZoomMap(0.8f); break;
                    case Keys.Left: editor.PanMap(50, 0); break;
                    case Keys.Right: editor.PanMap(-50, 0); break;
                    case Keys.Up: editor.PanMap(0, 50); break;
                    case Keys.Down: editor.PanMap(0, -50); break;
                    default: e.Handled = false; break;
                }
            }
        }
    }
}
