/*
 * Draws one taxiway link of an airport layout as a Piccolo path between a start taxi point and an
 * end shape, and routes undo, redo and hover highlighting for it. Draw builds the geometry in a
 * local frame, as a segment from (0,0) to (0,length) along the y axis. It then moves that frame to
 * the start node's offset and rotates it by the bearing toward the end node. The private draw
 * helpers pick the geometry and pen for each DrawType. Do, Undo and Redo can pass a non-cascading
 * call down to child items, both end nodes, the TaxiwayPath record and the companion surface
 * shape.
 */
using System;
using System.Drawing;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Nodes;
using UMD.HCIL.Piccolo.Util;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Helpers;
using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIATaxipath : SYRITIAShapeBase
    {
        /// <summary>
        /// The model record behind this shape; the constructor sets its Tag to this shape, and
        /// every description and colour is read from it.
        /// </summary>
        private readonly TaxiwayPath taxipath;
        private SceneryBase endPosition = new SceneryBase();
        private SceneryBase startPosition = new SceneryBase();
        private SYRITIATaxipath currentState;
        /// <summary>
        /// Bearing in degrees from the start offset to the end offset, as applied by the last Draw.
        /// The next Draw rotates by its negative first, so rotations never pile up.
        /// </summary>
        private double alpha;
        private SYRITIAShapeBase endNode;
        private SYRITIATaxiPoint startNode;
        /// <summary>
        /// Distance between the end nodes, cached by Draw and by the Length property; addArrow
        /// reads it to place the arrow at mid-link.
        /// </summary>
        private double length;
        private SYRITIATaxipathSurface surface;
        private bool drawAsNamed;

        /// <summary>
        /// True when the last draw used DrawType.Hidden; OnMouseLeave reads it.
        /// </summary>
        private bool hidden = false;

        #region Constructors

        public SYRITIATaxipath() { }

        public SYRITIATaxipath(TaxiwayPath pTaxipath, SYRITIAShapeBase pStartNode, SYRITIAShapeBase pEndNode)
        {

            sceneryObject = pTaxipath;
            // The start node must be an SYRITIATaxiPoint or the cast throws. The end node may be any
            // shape.
            startNode = (SYRITIATaxiPoint)pStartNode;
            endNode = pEndNode;
            pTaxipath.Tag = this;

            taxipath = pTaxipath;
            // For example, a Taxi path from point 3 to point 7 gets a name built from "Taxiway ",
            // its PathType, then " [3 > 7]".
            displayName = "Taxiway " + pTaxipath.PathType + " [" + pTaxipath.PathStart + " > " + pTaxipath.PathEnd + "]";

            startPosition = pStartNode.SceneryObject;
            endPosition = pEndNode.SceneryObject;

            // The surface gets the same two nodes; the StartNode and EndNode setters keep it in
            // step later.
            surface = new SYRITIATaxipathSurface(pTaxipath, pStartNode, pEndNode);


            pTaxipath.Tag = this;
            // Tag is set both ways, so code holding either the record or the shape can reach the
            // other.
            Tag = pTaxipath;

            // Starting with drawn false makes the first Draw skip undoing a rotation and
            // translation that were never applied.
            drawn = false;
            IsDraggable = true;
            hasDrawProperties = true;

            shapeType = ShapeType.Taxipath;
            G.Layers.AssignLayer(this);
        }

        #endregion Constructors

        #region Methods

        public override void Do(bool cascade)
        {
            // With cascade on, each dependent shape gets a non-cascading call, so the same step is
            // not handed back and forth between linked shapes.
            if (cascade)
            {
                foreach (SYRITIAShapeBase item in items)
                {
                    item.Do(false);
                }
                endNode.Do(false);
                startNode.Do(false);
            }

            // The record's change is applied first, then the surface's, and only then is this
            // shape's state pushed; the redo stack is cleared because a new action ends any redo
            // chain.
            taxipath.Do(true);
            surface.Do(false);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        public override void Undo(bool cascade)
        {
            // With nothing to undo, the method returns before touching any item, node, record or
            // surface.
            if (undoStack.Count <= 0) return;

            if (cascade)
            {
                foreach (SYRITIAShapeBase item in items)
                {
                    item.Undo(false);
                }
                endNode.Undo(false);
                startNode.Undo(false);
            }
            taxipath.Undo(true);
            surface.Undo(false);
            // The current state goes onto the redo stack before the previous one is popped, so a
            // later Redo can return to it.
            SaveState();
            redoStack.Push(currentState);
            currentState = (SYRITIATaxipath)undoStack.Pop();
            RestoreState();
        }

        public override void Redo(bool cascade)
        {
            // With nothing to redo, the method returns before touching anything, just as Undo
            // does.
            if (redoStack.Count <= 0) return;

            if (cascade)
            {
                foreach (SYRITIAShapeBase item in items)
                {
                    item.Redo(false);
                }
                endNode.Redo(false);
                startNode.Redo(false);
            }
            taxipath.Redo(true);
            surface.Redo(false);
            // This mirrors Undo: the current state goes onto the undo stack, and the popped redo
            // state becomes current.
            SaveState();
            undoStack.Push(currentState);
            currentState = (SYRITIATaxipath)redoStack.Pop();
            RestoreState();
        }

        public override void SaveState() { }

        public override void RestoreState() { }


        /// <summary>
        ///     Connect this taxiway link between two points
        /// </summary>
        /// <param name="drawType"></param>
        public override void Draw(DrawType drawType)
        {

            base.Draw(drawType);
            // On a redraw, the earlier rotation is undone first. The translation is undone only if
            // the start node has moved since the last Draw, because otherwise the frame stays
            // where it is.
            if (drawn)
            {
                this.RotateBy((float)-alpha);
                if (startPosition.Position.Latitude.Decimal != currentLatitude
                      || startPosition.Position.Longitude.Decimal != currentLongitude)
                {
                    this.TranslateBy(-Offset.X, -Offset.Y);
                }
            }
            drawn = true;
            // The length is measured between the node offsets, and the segment is drawn in the
            // unrotated local frame, where y = length reaches the end node.
            length = PUtil.DistanceBetweenPoints(startNode.Offset, endNode.Offset);
            doDrawing(drawType, length);
            // The start node's latitude and longitude are compared with the values stored at the
            // last placement, and the frame is moved to the start node's offset only when they
            // differ.
            if (startPosition.Position.Latitude.Decimal != currentLatitude
                 || startPosition.Position.Longitude.Decimal != currentLongitude)
            {
                Offset = startNode.Offset;
                this.TranslateBy(Offset.X, Offset.Y);
                currentLatitude = startPosition.Position.Latitude.Decimal;
                currentLongitude = startPosition.Position.Longitude.Decimal;
            }

            // The rotation is applied last, after the geometry and placement, so the local y axis
            // points from the start node to the end node.
            alpha = FSMath.BearingBetweenPoints2D(startNode.Offset, endNode.Offset);
            this.RotateBy((float)alpha);
            DrawType dt = DrawType.Normal;
            // The surface shape has its own visibility switch, separate from the draw type used
            // for the link line.
            if (!G.TaxipathDrawProperties.ShowSurface)
            {
                dt = DrawType.Hidden;
            }
            if (Surface != null) Surface.Draw(dt);
            Surface.InvalidatePaint();
        }

        public override void SetColors()
        {
            // At night the record's colour is darkened through ControlPaint.Dark, and the pen
            // width comes from the global taxipath draw properties.
            Color c1 = G.Night ? ControlPaint.Dark(taxipath.DrawColor) : taxipath.DrawColor;
            Pen = new Pen(c1, G.TaxipathDrawProperties.LineWidth);
            SetBrush(c1, G.Night, G.NightDarkenFactor);
        }

        public override void Move(FSPoint endReference)
        {
        }

        public override void EndDrag()
        {
            // A path follows its points: dragged alone, it goes back between them.
            OffsetBy(Offset.X - OffsetX, Offset.Y - OffsetY);
        }

        public override string Name()
        {
            string dLength = "Length: ";
            if (DefinedUnits.Dimension == DimensionUnits.Feet)
            {
                // Length is kept in metres; 3.28083992004395 is feet per metre, so a 100 m link
                // shows as "328.1 ft".
                dLength += (Length * 3.28083992004395).ToString("######0.0 ft");
            }
            else
            {
                dLength += Length.ToString("######0.0 m");
            }
            string desc1 = "Taxipath" +
                              "\r\nType: " + taxipath.PathType.ToString().PascalCase() +
                              "\r\nWidth: " + taxipath.Width + " " + DefinedUnits.Dimension +
                              "\r\nSurface: " + taxipath.Surface.ToString().PascalCase() +
                              "\r\n" + dLength +
                              "\r\nHeading: " + Heading.ToString("000.0000 deg") +
                              "\r\n" + taxipath.PathStart + " > " + taxipath.PathEnd;
            // The Flatten and SurfaceQuery lines appear only when the airport is marked as sloped.
            if (FSEnvironment.AirportIsSloped)
            {
                desc1 = desc1 + "\r\nFlatten: " + taxipath.Flatten +
                        "\r\nSurfQuery: " + taxipath.SurfaceQuery;
            }
            return desc1;
        }

        public override string ShortName()
        {
            return taxipath.PathType.ToString().PascalCase() + " Link [" + taxipath.PathStart + " > " + taxipath.PathEnd + "]";
        }

        public void LinkCheck(bool check)
        {
            if (check)
            {
                // The draw type in use before highlighting is saved, so that LinkCheck(false) can
                // draw the link back the way it was.
                drawTypeBeforeLinkCheck = lastUsedDrawType;
                Draw(DrawType.LinkCheck);
            }
            else
            {
                Draw(drawTypeBeforeLinkCheck);
            }
        }

        #endregion Methods

        #region Event_Handlers

        public override void OnMouseEnter(PInputEventArgs e)
        {
            try
            {
                // Hovering an unselected link draws it in LinkCheck style; selected links keep
                // their selection drawing.
                if (!selected)
                {
                    LinkCheck(true);
                }

                base.OnMouseEnter(e);
            }
            catch { }
        }

        public override void OnMouseLeave(PInputEventArgs e)
        {
            try
            {
                // The restore is skipped while the last draw was Hidden, as well as when the link
                // is selected.
                if (!hidden && !selected)
                {
                    LinkCheck(false);
                }

                base.OnMouseLeave(e);
            }
            catch { }
        }

        #endregion Event_Handlers

        #region Draw_Helpers

        private void doDrawing(DrawType drawType, double pLength)
        {
            // The hidden flag and the last draw type are both recorded before drawing, because
            // OnMouseLeave and LinkCheck read them later.
            hidden = (drawType == DrawType.Hidden);

            lastUsedDrawType = drawType;
            // Child paths, such as the named side lines, do not take picks, so mouse events go to
            // the link itself.
            ChildrenPickable = false;
            switch (drawType)
            {
                // The Hidden and Night cases add no geometry at all.
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    Surface.Visible = true;
                    drawNormal(pLength);
                    break;
                case DrawType.Selected:
                    Surface.Visible = true;
                    drawSelected(pLength);
                    break;
                case DrawType.LinkCheck:
                    // The LinkCheck case draws a plain line in AntiqueWhite at the configured
                    // width, whatever the path type.
                    AddLine(0, 0, 0, (float)pLength);
                    Pen = new Pen(Brushes.AntiqueWhite, G.TaxipathDrawProperties.LineWidth);
                    break;
                case DrawType.Night:
                    break;
                case DrawType.ColorTaxiwayByName:
                    drawColorTaxiwayByName(pLength);
                    break;
            }
        }


        private void drawColorTaxiwayByName(double pLength)
        {
            // The pen stays gray for TaxiPathType.None. For the other types, an empty DrawColor is
            // first filled from the colour settings, and that colour is written back into the
            // record, then used.
            TaxiPathType tpt = taxipath.PathType;
            float wide = G.TaxipathDrawProperties.LineWidth;
            Pen color = new Pen(Brushes.Gray, wide);
            switch (tpt)
            {
                case TaxiPathType.None:
                    break;
                case TaxiPathType.Taxi:
                    if (taxipath.DrawColor.IsEmpty) taxipath.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.LINK_TAXI);
                    color = new Pen(taxipath.DrawColor, wide);
                    break;
                case TaxiPathType.Runway:
                    if (taxipath.DrawColor.IsEmpty) taxipath.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.LINK_RUNWAY);
                    color = new Pen(taxipath.DrawColor, wide);
                    break;
                case TaxiPathType.Parking:
                    if (taxipath.DrawColor.IsEmpty) taxipath.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.LINK_PARKING);
                    color = new Pen(taxipath.DrawColor, wide);
                    break;
                case TaxiPathType.Path:
                    if (taxipath.DrawColor.IsEmpty) taxipath.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.LINK_PATH);
                    color = new Pen(taxipath.DrawColor, wide);
                    break;
                case TaxiPathType.Closed:
                    if (taxipath.DrawColor.IsEmpty) taxipath.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.LINK_CLOSED);
                    color = new Pen(taxipath.DrawColor, wide);
                    break;
                case TaxiPathType.Vehicle:
                    if (taxipath.DrawColor.IsEmpty) taxipath.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.LINK_VEHICLE);
                    color = new Pen(taxipath.DrawColor, wide);
                    break;
            }
            // The link is drawn as a filled rectangle LineWidth wide. Two thin lines in the colour
            // for TaxiNameIndex run inside it, for example at x = -1 and x = +1 when LineWidth is
            // 4.
            drawSurface((float)pLength, wide);
            Pen = color;
            Pen namedPen = new Pen(U.GetTaxiColorByIndex(taxipath.TaxiNameIndex), 0.75f);
            float offset = G.TaxipathDrawProperties.LineWidth * 0.25f;
            PPath left = PPath.CreateLine(-offset, 0f, -offset, (float)pLength);
            left.Pen = namedPen;
            left.Brush = null;
            AddChild(left);
            PPath right = PPath.CreateLine(offset, 0f, offset, (float)pLength);
            right.Pen = namedPen;
            right.Brush = null;
            AddChild(right);
        }

        private void drawSelected(double pLength)
        {
            float wide = G.TaxipathDrawProperties.LineWidth;
            // A locked item gets the locked-item colour instead of the selection colour.
            Pen = sceneryObject.LockStatus == LockStatus.Locked
                   ? new Pen(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM), wide)
                   : new Pen(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM), wide);
            AddLine(0f, 0f, 0f, (float)pLength);
            if (G.TaxipathDrawProperties.ShowArrow)
            {
                addArrow();
            }
        }

        private void drawSurface(float pLength, float wide)
        {
            // Corners go in order down the left edge, across the end, and up the right edge. With
            // wide 4 and pLength 50 they are (-2,0), (-2,50), (2,50) and (2,0).
            PointF p1 = new PointF(-wide / 2, 0);
            PointF p2 = new PointF(-wide / 2, pLength);
            PointF p3 = new PointF(wide / 2, pLength);
            PointF p4 = new PointF(wide / 2, 0);
            PointF[] points = new PointF[4];
            points[0] = p1;
            points[1] = p2;
            points[2] = p3;
            points[3] = p4;

            AddPolygon(points);
        }

        private void drawNormal(double pLength)
        {
            TaxiPathType tpt = taxipath.PathType;
            float wide = G.TaxipathDrawProperties.LineWidth;
            switch (tpt)
            {
                // The default colour is filled here in the same way as in drawColorTaxiwayByName.
                // The line's pen itself is set at the end of the method, by SetColors, from that
                // colour.
                case TaxiPathType.None:
                    break;
                case TaxiPathType.Taxi:
                    if (taxipath.DrawColor.IsEmpty) taxipath.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.LINK_TAXI);
                    break;
                case TaxiPathType.Runway:
                    if (taxipath.DrawColor.IsEmpty) taxipath.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.LINK_RUNWAY);
                    break;
                case TaxiPathType.Parking:
                    if (taxipath.DrawColor.IsEmpty) taxipath.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.LINK_PARKING);
                    break;
                case TaxiPathType.Path:
                    if (taxipath.DrawColor.IsEmpty) taxipath.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.LINK_PATH);
                    break;
                case TaxiPathType.Closed:
                    if (taxipath.DrawColor.IsEmpty) taxipath.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.LINK_CLOSED);
                    break;
                case TaxiPathType.Vehicle:
                    if (taxipath.DrawColor.IsEmpty) taxipath.DrawColor = G.ColorSettings.GetColor(SYRITIAColorType.LINK_VEHICLE);
                    break;
            }
            AddLine(0f, 0f, 0f, (float)pLength);
            if (drawAsNamed)
            {
                Pen namedPen = new Pen(Brushes.Red, 0.75f);
                // The red side lines sit at 0.75 × LineWidth, outside the main line, which covers
                // only ±0.5 × LineWidth. With LineWidth 4, the line covers -2 to 2 and the side
                // lines are at ±3.
                float offset = G.TaxipathDrawProperties.LineWidth * 0.75f;
                PPath left = PPath.CreateLine(-offset, 0f, -offset, (float)pLength);
                left.Pen = namedPen;
                left.Brush = null;
                AddChild(left);
                PPath right = PPath.CreateLine(offset, 0f, offset, (float)pLength);
                right.Pen = namedPen;
                right.Brush = null;
                AddChild(right);
            }
            if (G.TaxipathDrawProperties.ShowArrow)
            {
                addArrow();
            }
            // SetColors runs last, so the pen uses the DrawColor that may have just been filled
            // above.
            SetColors();
        }

        private void addArrow()
        {
            // This adds a triangle at mid-link pointing toward the end node. With LineWidth 2 and
            // length 100, its base runs from (-2.5,50) to (2.5,50) and its tip is at (0,60).
            float height = G.TaxipathDrawProperties.LineWidth * 5;
            float wide = G.TaxipathDrawProperties.LineWidth * 2.5f;

            PointF[] points = new PointF[3];
            points[0].X = -wide / 2;
            points[0].Y = (float)length / 2;
            points[1].X = 0;
            points[1].Y = height + (float)length / 2;
            points[2].X = wide / 2;
            points[2].Y = (float)length / 2;
            AddPolygon(points);
        }
        #endregion Draw_Helpers

        #region Helpers


        /// <summary>
        /// Retrieves the bearing of the link in either the forward or reverse direction.
        /// </summary>
        /// <param name="direction"><see cref="ForwardReverse.Forward"/> or <see cref="ForwardReverse.Reverse"/></param>
        /// <returns>The bearing of the line in degrees according to the direction.</returns>
        public double Bearing(ForwardReverse direction)
        {
            // Forward returns alpha + 180 passed through FSMath.BoxBearing, and Reverse returns
            // alpha unchanged. For example, with alpha 90, Forward gives BoxBearing(270).
            return direction == ForwardReverse.Forward ? FSMath.BoxBearing(alpha + 180) : alpha;
        }

        /// <summary>
        /// Retrieves the bearing of taxiway link depending on direction of travel made indicated by with which end of the link we are dealing.
        /// </summary>
        /// <param name="node">The node connected at either end of the <see cref="SYRITIATaxipath"/>.</param>
        public double Bearing(SYRITIAShapeBase node)
        {
            // The start node is checked first, so a link whose ends are the same node gives the
            // Forward bearing. Any other node gives -1.
            if (node == startNode)
            {
                return Bearing(ForwardReverse.Forward);
            }
            if (node == endNode)
            {
                return Bearing(ForwardReverse.Reverse);
            }
            return -1;
        }

        #endregion Helpers

        #region Properties

        public int EndIndex
        {
            get { return taxipath.PathEnd; }
            set { taxipath.PathEnd = value; }
        }

        public SYRITIAShapeBase EndNode
        {
            get { return endNode; }
            set
            {
                endNode = value;
                // The position and the surface's end are updated together with the node, so later
                // Draw calls and the surface measure from the new shape.
                endPosition = endNode.SceneryObject;
                Surface.EndNode = endNode;
                Surface.EndPosition = endPosition;
            }
        }

        public int StartIndex
        {
            get { return taxipath.PathStart; }
            set { taxipath.PathStart = value; }
        }

        public SYRITIAShapeBase StartNode
        {
            get { return startNode; }
            set
            {
                // Start nodes must be SYRITIATaxiPoint here as well, or the cast throws.
                startNode = (SYRITIATaxiPoint)value;
                // The start position drives the change check in Draw, so a new start node with a
                // different latitude or longitude causes the frame to move on the next Draw.
                startPosition = startNode.SceneryObject;
                Surface.StartNode = startNode;
                Surface.StartPosition = startPosition;
            }
        }

        public SYRITIATaxipathSurface Surface
        {
            get { return surface; }
            set { surface = value; }
        }

        public bool DrawAsNamed
        {
            get { return drawAsNamed; }
            set { drawAsNamed = value; }
        }

        /// <summary>
        ///     The length of the path
        /// </summary>
        public double Length
        {
            get
            {
                // Unlike Draw, which measures between node offsets, this measures between node
                // centre points. It also overwrites the cached length that addArrow uses.
                PointF p1 = startNode.CenterPoint();
                PointF p2 = endNode.CenterPoint();
                length = PUtil.DistanceBetweenPoints(p1, p2);
                return length;
            }
        }

        /// <summary>
        /// The heading of the taxiway link in cardinal degrees.
        /// </summary>
        public double Heading
        {
            // Heading is the Forward bearing, so it is alpha turned by 180 degrees.
            get { return Bearing(ForwardReverse.Forward); }
        }
        #endregion Properties
    }
}
