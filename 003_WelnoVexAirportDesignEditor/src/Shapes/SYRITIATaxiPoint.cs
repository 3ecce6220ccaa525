/*
 * Shows one taxiway point as a Piccolo node on the airport map and keeps it in step with its
 * TaxiwayPoint record. The items list holds the SYRITIATaxipath links attached to the point. Undo
 * and redo pass through the record first and then swap snapshots of these links and two flags.
 * Each Draw call clears the old offset, rebuilds the child shapes for the requested state,
 * reapplies the offset and redraws the surface. Dragging turns the screen movement into new
 * latitude and longitude, then redraws neighbouring links and nodes, but only on every
 * G.TaxiLinkDragFactor-th drag step.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using System.Drawing.Drawing2D;
using System.Linq;
using UMD.HCIL.Piccolo.Nodes;
using UMD.HCIL.Piccolo.Util;
using UMD.HCIL.Piccolo.Event;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Enumerations;
#pragma warning disable 1591
#pragma warning disable 1574
namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// Piccolo node for one taxiway point; items holds the SYRITIATaxipath links attached to it, and
    /// the same list is snapshotted for undo.
    /// </summary>
    [Serializable]
    public class SYRITIATaxiPoint : SYRITIAShapeBase
    {
        #region Constructors ------------------------------------------------

        /// <summary>
        /// Default parameterless constructor.
        /// </summary>
        public SYRITIATaxiPoint()
        {
        }

        /// <summary>
        /// Constructor.  Takes the sceneryObject object and initializes fields as needed.
        /// </summary>
        public SYRITIATaxiPoint(TaxiwayPoint taxiPoint, bool pShowHoldShortLimits)
        {
            // The node and the record refer to each other: the node keeps the TaxiwayPoint as both
            // sceneryObject and taxiPoint, and the record's Tag points back to this node.
            sceneryObject = taxiPoint;
            index = taxiPoint.Index;
            this.taxiPoint = taxiPoint;
            taxiPoint.Tag = this;
            name = taxiPoint.Name;
            // The surface exists only on nodes built by this constructor, because the
            // parameterless constructor leaves it null; Draw tests surface for null before drawing
            // it.
            surface = new SYRITIATaxiPointSurface(taxiPoint);

            // Because drawn starts false, the first Draw skips ReverseOffset, since no offset has
            // been applied yet.
            drawn = false;
            hasDrawProperties = true;
            this.IsDraggable = true;
            shapeType = Enumerations.ShapeType.TaxiPoint;
            showHoldShortLimits = pShowHoldShortLimits;
            G.Layers.AssignLayer(this);
        }
        #endregion

        #region Members -----------------------------------------------------
        /// <summary>
        /// Snapshot used by undo and redo; it is a bare SYRITIATaxiPoint built by the parameterless
        /// constructor, so it has no taxiPoint or surface and must never be drawn.
        /// </summary>
        private SYRITIATaxiPoint currentState;
        /// <summary>
        /// Holds the hold-short markings. DrawHoldShort and DrawIlsHoldShort replace it with a new
        /// path, and SetColors empties it before rebuilding.
        /// </summary>
        private PPath drawing = new PPath();
        private bool showHoldShortLimits;
        private bool hideSurface;
        private Color markingColor = Color.Yellow;
        /// <summary>
        /// Changed only by IncrementSurfaceCount and DecrementSurfaceCount, and Decrement never
        /// takes it below zero; undo and redo restore it from snapshots.
        /// </summary>
        private int surfaceCount;
        private TaxiwayPoint taxiPoint;
        private bool hidden;
        private bool selecting;
        private SYRITIATaxiPointSurface surface;
        /// <summary>
        /// Counts EndDrag calls that actually moved the point, and wraps to zero once it passes
        /// 10000. It controls how often neighbours are redrawn during a drag.
        /// </summary>
        private int endDragCounter;
        #endregion

        public override void Do(bool cascade)
        {
            // The TaxiwayPoint records the step first, and then the node's own snapshot is pushed.
            // Any new action clears the redo stack, so an earlier redo branch can no longer be
            // replayed.
            taxiPoint.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }
        public override void Undo(bool cascade)
        {
            // With an empty undo stack nothing happens, and the record's Undo is not called
            // either. Otherwise the present state goes onto redo and the popped snapshot becomes
            // current, so after Do then Undo the node is back to the state recorded at Do.
            if (undoStack.Count > 0)
            {
                taxiPoint.Undo(true);
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIATaxiPoint)undoStack.Pop();
                RestoreState();
            }
        }
        public override void Redo(bool cascade)
        {
            // Mirror of Undo: the present state goes onto undo and the top redo snapshot is
            // restored. An empty redo stack makes this a no-op.
            if (!(redoStack.Count > 0)) return;
            taxiPoint.Redo(true);
            SaveState();
            undoStack.Push(currentState);
            currentState = (SYRITIATaxiPoint)redoStack.Pop();
            RestoreState();
        }
        public override void SaveState()
        {
            // A snapshot holds only showHoldShortLimits, surfaceCount and a new list with the same
            // link objects as items. Position and drawing are left to the TaxiwayPoint's own undo.
            currentState = new SYRITIATaxiPoint {showHoldShortLimits = showHoldShortLimits, surfaceCount = surfaceCount};
            currentState.items.AddRange(items);
        }
        public override void RestoreState()
        {
            surfaceCount = currentState.surfaceCount;
            showHoldShortLimits = currentState.showHoldShortLimits;
            // Clearing before AddRange makes items exactly equal to the snapshot's list instead of
            // appending to the links already there.
            items.Clear();
            items.AddRange(currentState.items);
        }
        public override void OnMouseEnter(PInputEventArgs e)
        {
            // Entering the node runs through MouseEnter into the method named MouseLeave, which
            // carries the hover-on behaviour: links turn on LinkCheck(true) and the node draws in
            // the LinkCheck style.
            MouseEnter(e);
        }
        public void MouseEnter(PInputEventArgs e)
        {
            MouseLeave(e);
        }
        public void MouseLeave(PInputEventArgs e)
        {
            // Any exception in the hover handling ends the method with nothing drawn further.
            try
            {
                foreach (SYRITIATaxipath item in items)
                {
                    item.LinkCheck(true);
                }
                // A selected node keeps its selected look while hovered; only unselected nodes
                // switch to the LinkCheck style.
                if (!selected)
                {
                    Draw(DrawType.LinkCheck);
                }
                base.OnMouseEnter(e);
            }
            catch {}
        }

        public override void OnMouseLeave(PInputEventArgs e)
        {
            try
            {
                foreach (SYRITIATaxipath item in items)
                {
                    item.LinkCheck(false);
                }
                // A node last drawn as Hidden stays hidden when the pointer leaves. Otherwise it
                // returns to Selected or Normal according to the selected flag.
                if (!hidden)
                {
                    Draw(selected ? DrawType.Selected : DrawType.Normal);
                }
                base.OnMouseLeave(e);
            }
            catch {}
        }

        public override bool Selected(bool isSelected)
        {
            try
            {
                // While selecting is true, Draw skips the surface redraw. It is reset in both the
                // normal path and the catch.
                selected = isSelected;
                selecting = true;
                if (selected)
                {
                    Draw(DrawType.Selected);
                    lastState = DrawType.Selected;
                }
                else
                {
                    Draw(DrawType.Normal);
                    lastState = DrawType.Normal;
                }
                selecting = false;
                // The method returns false on success and true when drawing threw. In the throwing
                // case the node is also put back to unselected and Normal.
                return false;
            }
            catch
            {
                selecting = false;
                selected = false;
                lastState = DrawType.Normal;
                return true;
            }
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            // ReverseOffset runs only after the node has been drawn once, so the offset is removed
            // before SetOffset applies it again below.
            if (drawn)
            {
                ReverseOffset();
            }
            drawn = true;
            // hidden records the last requested state so that OnMouseLeave does not redraw a
            // hidden node.
            hidden = drawType == DrawType.Hidden;

            DoDrawing(drawType);
            SetOffset();

            // The surface is redrawn on every Draw except while Selected is running, or on nodes
            // with no surface.
            if ((surface != null) && !selecting)
            {
                Surface.Draw(DrawType.Normal);
            }
        }

        public void DisplayAltitude()
        {
            // The label is the altitude with one decimal plus the first letter of the altitude
            // unit's name; for example, 12.34 with a unit named Feet gives "12.3F".
            var p = new PText(taxiPoint.Altitude.ToString("0.0")+DefinedUnits.Altitude.ToString().Substring(0, 1))
            {
                Brush = Brushes.Black,
                Font = G.AltitudeFont,
                TextBrush = Brushes.Yellow
            };
            // The label is shifted left by half its width so it is centred over the node.
            p.TranslateBy(-(p.Bounds.Width/2f), -2.5f);
            AddChild(p);
        }

        public override void EndDrag()
        {
            if (sceneryObject == null)
            {
                return;
            }
            // The centre of the node's bounds is converted to parent coordinates so it can be
            // compared with startDragPosition; an unchanged position ends the drag step with no
            // work.
            var newPos = PUtil.CenterOfRectangle(Bounds);
            newPos = LocalToParent(newPos);
            if (newPos == startDragPosition)
            {
                return;
            }

            var dx = newPos.X - startDragPosition.X;
            var dy = newPos.Y - startDragPosition.Y;
            // dy is passed negated, so screen y and the latitude offset run in opposite
            // directions. Longitude is then moved using the latitude just updated.
            sceneryObject.Position.Latitude.Decimal = FSCoordMath.IncrementLatitudeByOffsetY(sceneryObject.Position, -dy, FSEnvironment.CoordMathMethod);
            sceneryObject.Position.Longitude.Decimal = FSCoordMath.IncrementLongitudeByOffsetX(sceneryObject.Position, dx, sceneryObject.Position.Latitude.Decimal, FSEnvironment.CoordMathMethod);
            // The offset is recomputed from the new coordinates so the node sits exactly where the
            // record now says. startDragPosition moves too, so the next call measures only the new
            // movement.
            Offset = CoordinateTransforms.CoordinatesToOffsetXY(sceneryObject, FSEnvironment.CoordMathMethod);
            startDragPosition = newPos;
            Draw(DrawType.Selected);

            // For example, with a TaxiLinkDragFactor of 3, links and neighbours are redrawn on
            // counts 3, 6, 9 and so on, while other moves only redraw this node.
            endDragCounter++;

            if (endDragCounter > 10000)
            {
                endDragCounter = 0;
            }

            if ((endDragCounter % G.TaxiLinkDragFactor) != 0)
            {
                return;
            }
            // Each link is redrawn, and so is the node at its other end. When that node has more
            // than one link, all of its links are redrawn too, so joints next to the moved point
            // follow it. The start node is cast directly, while the end node is first checked to
            // be a TaxiPoint.
            foreach (SYRITIATaxipath link in items)
            {
                link.Draw(DrawType.Normal);
                if (link.StartNode != this)
                {
                    var sNode = (SYRITIATaxiPoint) link.StartNode;
                    sNode.Draw(DrawType.Normal);
                    if (sNode.Items.Count > 1)
                    {
                        foreach (SYRITIATaxipath item in sNode.Items)
                        {
                            item.Draw(DrawType.Normal);
                        }
                    }
                }
                if ((link.EndNode.ShapeType != Enumerations.ShapeType.TaxiPoint) || (link.EndNode == this))
                {
                    continue;
                }
                var eNode = (SYRITIATaxiPoint) link.EndNode;
                eNode.Draw(DrawType.Normal);
                if (eNode.Items.Count <= 1)
                {
                    continue;
                }
                foreach (SYRITIATaxipath item in eNode.Items)
                {
                    item.Draw(DrawType.Normal);
                }
            }
            // The surface is drawn unless HideSurface is set, in which case it is drawn as Hidden.
            if ((surface != null) && !hideSurface)
            {
                Surface.Draw(DrawType.Normal);
            }
            else
            {
                Surface.Draw(DrawType.Hidden);
            }
        }

        public override string Name()
        {
            // Builds a multi-line description of type, index and orientation. On sloped airports
            // it adds the altitude with two decimals and the unit's first letter.
            string omsg = "Type: " + FSFormat.PascalCase(taxiPoint.PointType.ToString()) + "\r\n" +
                        "Index: " + taxiPoint.Index + "\r\n" +
                        "Oriented: " + FSFormat.PascalCase(taxiPoint.Orientation.ToString());
            if (FSEnvironment.AirportIsSloped)
            {
                omsg = omsg + "\r\nAlt: " + taxiPoint.Altitude.ToString("0.00") + DefinedUnits.Altitude.ToString().Substring(0, 1);
            }
            return omsg;
        }

        public override string ShortName()
        {
            // An index of 7 gives "Node 7".
            return String.Format("Node {0}", taxiPoint.Index);
        }

        #region Non-Public Methods ------------------------------------------
        private void DoDrawing(DrawType drawType)
        {
            // Every state except Hidden gets a small black centre dot 0.2 units across. Night adds
            // nothing else, and Hidden adds nothing at all.
            if (drawType != DrawType.Hidden)
            {
                var node = PPath.CreateEllipse(-0.1f, -0.1f, 0.2f, 0.2f);
                node.Brush = Brushes.Black;
                node.Pen = null;
                AddChild(node);
            }

            switch (drawType)
            {
                case DrawType.Hidden:
                case DrawType.Night:
                    break;
                case DrawType.Normal:
                {
                    Brush brush = Brushes.White;
                    Surface.Visible = true;
                    // DrawColor is stored on the record so that SetColors can apply it again with
                    // night darkening. Types not listed keep the white brush and their previous
                    // DrawColor.
                    switch (taxiPoint.PointType)
                    {
                        case TaxiwayPointType.Runway:
                            taxiPoint.DrawColor = Color.Wheat;
                            brush = new SolidBrush(taxiPoint.DrawColor);
                            break;
                        case TaxiwayPointType.Normal:
                            taxiPoint.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.TAXIPOINT_NORMAL);
                            brush = new SolidBrush(taxiPoint.DrawColor);
                            break;
                        case TaxiwayPointType.HoldShort:
                            taxiPoint.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.TAXIPOINT_HOLD_SHORT);
                            brush = new SolidBrush(taxiPoint.DrawColor);
                            DrawHoldShort();
                            break;
                        case TaxiwayPointType.ILS:
                            taxiPoint.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.TAXIPOINT_ILS_HOLD_SHORT);
                            brush = new SolidBrush(taxiPoint.DrawColor);
                            DrawIlsHoldShort();
                            break;
                        case TaxiwayPointType.HdShrtNotDrwn:
                            taxiPoint.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.TAXIPOINT_HOLD_SHORT_NO_DRAW);
                            brush = new SolidBrush(taxiPoint.DrawColor);
                            break;
                        case TaxiwayPointType.ILSNotDrawn:
                            taxiPoint.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.TAXIPOINT_ILS_HOLD_SHORT_NO_DRAW);
                            brush = new SolidBrush(taxiPoint.DrawColor);
                            break;
                    }


                    // The ellipse is centred on the origin: a diameter d spans from -d/2 to d/2 on
                    // both axes.
                    float nd = G.TaxipointDrawProperties.NormalDiameter;
                    AddEllipse(-nd/2, -nd/2, nd, nd);
                    Brush = brush;
                    Pen = null;
                    ChildrenPickable = false;
                    // SetColors runs after Brush is set, so its SetBrush from DrawColor decides
                    // the final fill. It also rebuilds the hold-short markings.
                    SetColors();
                    LimitRing();
                    if (FSEnvironment.AirportIsSloped && G.ShowSlopeAltitudes) DisplayAltitude();
                }
                    break;
                case DrawType.Selected:
                    Surface.Visible = true;
                    // A locked point is filled with the locked-item colour instead of the selected
                    // colour, so the two cases can be told apart.
                    Brush = (sceneryObject.LockStatus == LockStatus.Locked) ? new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM)) : new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));
                    float sd = G.TaxipointDrawProperties.SelectedDiameter;
                    AddEllipse(-sd/2, -sd/2, sd, sd);
                    Pen = null;
                    if (taxiPoint.PointType == TaxiwayPointType.HoldShort)
                    {
                        DrawHoldShort();
                    }
                    if (taxiPoint.PointType == TaxiwayPointType.ILS)
                    {
                        DrawIlsHoldShort();
                    }
                    LimitRing();
                    break;
                case DrawType.LinkCheck:
                    // The link-check look uses the normal diameter with an AntiqueWhite fill.
                    Brush = Brushes.AntiqueWhite;
                    float ld = G.TaxipointDrawProperties.NormalDiameter;
                    AddEllipse(-ld/2, -ld/2, ld, ld);
                    Pen = null;
                    LimitRing();
                    break;
            }
        }

        private void LimitRing()
        {
            // A ring is drawn only when limits are shown and the point is HoldShort or
            // HdShrtNotDrwn. No other point type gets one.
            if (!showHoldShortLimits)
            {
                return;
            }
            if ((taxiPoint.PointType == TaxiwayPointType.HoldShort) || (taxiPoint.PointType == TaxiwayPointType.HdShrtNotDrwn))
            {
                const float r = 68.6f; //225 feet
                // The ellipse is created from 0,0 with width 2r and then moved by -r, so its
                // centre lands on the node's origin.
                var ring = PPath.CreateEllipse(0, 0, r * 2, r * 2);
                ring.TranslateBy(-r, -r);
                ring.Brush = Brushes.Transparent;
                ring.Pen = new Pen(Brushes.Red, 0.5f);
                ChildrenPickable = false;
                AddChild(ring);
            }
        }

        private void DrawIlsHoldShort()
        {
            // With no links there is no heading to align to, and below zoom 0.75 nothing is drawn.
            // Both checks come before drawing is replaced, so the old path object stays.
            if (items.Count == 0)
            {
                return;
            }
            if (HideWhenSmall())
            {
                return;
            }
            drawing = new PPath();
            // The markings follow the last link in items: they take its heading and its width
            // minus 4. A width of 30 gives 26, and in metres mode 26/3.28084, about 7.92.
            int index = Items.Count - 1;
            var taxipath = (SYRITIATaxipath) Items[index];
            var segment = (TaxiwayPath) taxipath.SceneryObject;
            float size = (float) (segment.Width - 4);
            if (DefinedUnits.Dimension == DimensionUnits.Meters)
            {
                size = size/3.28084f;
            }
            drawing.RotateInPlace((float) taxipath.Heading);
            PPath line1 = PPath.CreateLine(-size/2, -0.9f, size/2, -0.9f);
            PPath line2 = PPath.CreateLine(-size/2, 0.9f, size/2, 0.9f);
            PPath yellow = PPath.CreateLine(-size/2 + 0.5f, -0.3f, size/2 - 0.5f, -0.3f);

            line1.Pen = new Pen(markingColor, 0.6f);
            line2.Pen = new Pen(markingColor, 0.6f);
            yellow.Pen = new Pen(markingColor, 1.8f);
            line1.Brush = null;
            line2.Brush = null;
            yellow.Brush = null;
            yellow.Pen.DashStyle = DashStyle.Custom;
            // The thick centre line is dashed in a repeating pattern of short dash, short gap,
            // short dash and long gap.
            yellow.Pen.DashPattern = new[] {0.3f, 0.3f, 0.3f, 2.75f};

            drawing.AddChild(line1);
            drawing.AddChild(line2);
            drawing.AddChild(yellow);

            // The AllNodes check keeps the same marking path from being added as a child twice.
            if (!AllNodes.Contains(drawing))
            {
                AddChild(drawing);
            }
        }

        private void DrawHoldShort()
        {
            // Unlike the ILS variant, drawing is replaced before the empty-items check, so a point
            // without links ends up with an empty path.
            drawing = new PPath();
            if (items.Count == 0)
            {
                return;
            }
            int index = Items.Count - 1;
            var taxipath = (SYRITIATaxipath) Items[index];
            var segment = (TaxiwayPath) taxipath.SceneryObject;
            float size = (float) (segment.Width - 4);
            if (DefinedUnits.Dimension == DimensionUnits.Meters)
            {
                size = size/3.28084f;
            }
            drawing.RotateInPlace((float) taxipath.Heading);
            // Four lines sit one unit apart, from -1.5 to 1.5, across the width taken from the
            // last link. The first two are solid and the last two are dashed 2 on, 2 off.
            PPath line1 = PPath.CreateLine(-size/2, -1.5f, size/2, -1.5f);
            PPath line2 = PPath.CreateLine(-size/2, -0.5f, size/2, -0.5f);
            PPath line3 = PPath.CreateLine(-size/2, 0.5f, size/2, 0.5f);
            PPath line4 = PPath.CreateLine(-size/2, 1.5f, size/2, 1.5f);
            line1.Pen = new Pen(markingColor, 0.5f);
            line2.Pen = new Pen(markingColor, 0.5f);
            line3.Pen = new Pen(markingColor, 0.5f);
            line4.Pen = new Pen(markingColor, 0.5f);
            line1.Brush = null;
            line2.Brush = null;
            line3.Brush = null;
            line4.Brush = null;
            line3.Pen.DashStyle = DashStyle.Custom;
            line3.Pen.DashPattern = new[] {2.0f, 2.0f};
            line4.Pen.DashStyle = DashStyle.Custom;
            line4.Pen.DashPattern = new[] {2.0f, 2.0f};

            drawing.AddChild(line1);
            drawing.AddChild(line2);
            drawing.AddChild(line3);
            drawing.AddChild(line4);

            // A Forward orientation turns the markings 180 degrees, which swaps the solid and
            // dashed sides relative to the link heading.
            if (taxiPoint.Orientation == ForwardReverse.Forward)
            {
                drawing.RotateInPlace(180.0f);
            }

            if (!AllNodes.Contains(drawing))
            {
                AddChild(drawing);
            }
        }

        #endregion

        #region Properties --------------------------------------------------

        public void IncrementSurfaceCount()
        {
            surfaceCount++;
        }

        public void DecrementSurfaceCount()
        {
            if (surfaceCount > 0)
            {
                surfaceCount--;
            }
        }

        public override void SetColors()
        {
            SetBrush(taxiPoint.DrawColor, G.Night, G.NightDarkenFactor);
            surface.SetColors();
	    	// markingColor is darkened at night. Existing pens keep the colour they were made
	    	// with, so the hold-short markings are emptied and rebuilt to pick up the new colour.
	    	markingColor = G.Night ? ControlPaint.Dark(Color.Yellow, G.NightDarkenFactor) : Color.Yellow;
            if (taxiPoint.PointType == TaxiwayPointType.HoldShort)
            {
                drawing.RemoveAllChildren();
                DrawHoldShort();
            }
            if (taxiPoint.PointType == TaxiwayPointType.ILS)
            {
                drawing.RemoveAllChildren();
                DrawIlsHoldShort();
            }
        }

        public override bool HideWhenSmall()
        {
            // Below a zoom of 0.75 the node counts as too small, and ILS hold-short markings are
            // skipped.
            if (G.CurrentZoom < 0.75f)
                return true;
            return false;
        }

        public bool ShowHoldShortLimits
        {
            get { return showHoldShortLimits; }
            set { showHoldShortLimits = value; }
        }

        public int SurfaceCount
        {
            get { return surfaceCount; }
        }

        public SYRITIATaxiPointSurface Surface
        {
            get { return surface; }
            set { surface = value; }
        }

        public bool HideSurface
        {
            get { return hideSurface; }
            set { hideSurface = value; }
        }

        public bool IsStraightThru
        {
            get
            {
                // A point is straight-through only with exactly two links. It counts when their
                // headings differ by less than 5 degrees, or when the first heading turned 180
                // degrees and passed through FSMath.BoxBearing is within 5 of the second; for
                // example, 10 and 12 pass the first test.
                if (items.Count != 2)
                {
                    return false;
                }
                var segmentA = (SYRITIATaxipath)items[0];
                var segmentB = (SYRITIATaxipath)items[1];
                if (Math.Abs(segmentA.Heading - segmentB.Heading) < 5)
                {
                    return true;
                }
                if (Math.Abs(FSMath.BoxBearing(segmentA.Heading + 180)-segmentB.Heading) < 5)
                {
                    return true;
                }
                return false;
            }
        }

        #endregion
    }
}
