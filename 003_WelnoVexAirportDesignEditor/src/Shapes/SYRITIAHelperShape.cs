/*
 * Draws a helper shape, such as a circle, arc, ellipse, polygon, rectangle, square or triangle,
 * for the HelperShape model it wraps, and keeps that model in step with edits made on the canvas.
 * Geometry is built round the node's own origin. Draw then applies the offset and turns it by the
 * model's heading, first undoing any earlier rotation and offset. Do, Undo and Redo pass each step
 * on to the model before moving snapshots between the undo and redo stacks. After a handle resize,
 * EndResizeBounds writes the new size and centre back into the model and redraws.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Util;
using UMD.HCIL.PiccoloX.Handles;
using UMD.HCIL.PiccoloX.Util;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIAHelperShape : SYRITIAShapeBase
    {
        /// <summary>
        /// The model this shape shows. It is the same object as sceneryObject, and its Tag points
        /// back to this shape.
        /// </summary>
        private readonly HelperShape helperShape;
        /// <summary>
        /// The snapshot that Do, Undo and Redo push onto and pop from the undo and redo stacks.
        /// </summary>
        private SYRITIAHelperShape currentState;
        /// <summary>
        /// The red centre marker that AddCenter creates when the shape is drawn selected.
        /// </summary>
        private SYRITIACircle center;

        public SYRITIAHelperShape()
        {
        }

        /// <summary>
        /// The model and this shape refer to each other: the shape stores the model, and the
        /// model's Tag holds the shape.
        /// </summary>
        public SYRITIAHelperShape(HelperShape pHelperShape)
        {
            sceneryObject = pHelperShape;
            helperShape = pHelperShape;
            displayName = pHelperShape.Name;
            pHelperShape.Tag = this;
            initialize();
        }

        private void initialize()
        {
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.HelperShape;
            Brush = Brushes.Transparent;
            // Layer assignment runs last, after the shape type and brush are set.
            G.Layers.AssignLayer(this);
        }

        public override void Do(bool cascade)
        {
            // The model changes before the snapshot is taken. Clearing the redo stack means a
            // fresh action drops any steps that could have been redone.
            helperShape.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        public override void Undo(bool cascade)
        {
            // An empty undo stack makes this a no-op, so the model is not undone either.
            if (undoStack.Count <= 0) return;
            helperShape.Undo(true);
            SaveState();
            redoStack.Push(currentState);
            // Entries are cast back to SYRITIAHelperShape, so only states of this type may be pushed
            // onto these stacks.
            currentState = (SYRITIAHelperShape) undoStack.Pop();
            RestoreState();
        }

        public override void Redo(bool cascade)
        {
            if (redoStack.Count <= 0) return;
            helperShape.Redo(true);
            SaveState();
            undoStack.Push(currentState);
            currentState = (SYRITIAHelperShape) redoStack.Pop();
            RestoreState();
        }

        public override void SaveState()
        {
        }

        public override void RestoreState()
        {
        }

        public override string Name()
        {
            double X = helperShape.X;
            double Y = helperShape.Y;
            string dim = DefinedUnits.Dimension.ToString();
            // Sizes are held in metres. Any other unit is shown in feet, so a 10 m diameter reads
            // "32.8 feet".
            if (DefinedUnits.Dimension != DimensionUnits.Meters) X *= 3.2808399200439453;
            // For a regular polygon Y is the number of sides, not a length, so it is never
            // converted.
            if ((DefinedUnits.Dimension != DimensionUnits.Meters) && (helperShape.ShapeType != HelperShapeType.RegularPolygon)) Y *= 3.2808399200439453;
            string s = "Helper Shape: " + helperShape.ShapeType.ToString();

            switch (helperShape.ShapeType)
            {
                case HelperShapeType.Circle:
                    s = s + "\r\nDiameter: " + X.ToString("#####0.0 ") + dim;
                    break;

                case HelperShapeType.Arc:
                    s = s + "\r\nDiameter: " + X.ToString("#####0.0 ") + dim;
                    s = s + "\r\nDegrees of Arc: " + helperShape.Z.ToString("##0.0 deg");
                    break;

                case HelperShapeType.EllipticalArc:
                    s = s + "\r\nMajor Axis: " + X.ToString("#####0.0 ") + dim;
                    s = s + "\r\nMinor Axis: " + Y.ToString("#####0.0 ") + dim;
                    s = s + "\r\nDegrees of Arc: " + helperShape.Z.ToString("##0.0 deg");
                    break;

                case HelperShapeType.Ellipse:
                    s = s + "\r\nMajor Axis: " + X.ToString("#####0.0 ") + dim;
                    s = s + "\r\nMinor Axis: " + Y.ToString("#####0.0 ") + dim;
                    break;

                case HelperShapeType.RegularPolygon:
                    // X is the polygon's bounding diameter, so it is halved. An X of 20 m shows
                    // "10.0 " followed by the unit.
                    s = s + "\r\nBounding Rad.: " + (X/2).ToString("#####0.0 ") + dim;
                    s = s + "\r\nSides: " + helperShape.Y.ToString();
                    break;

                case HelperShapeType.Rectangle:
                    s = s + "\r\nWidth: " + X.ToString("#####0.0 ") + dim;
                    s = s + "\r\nHeight: " + Y.ToString("#####0.0 ") + dim;
                    break;

                case HelperShapeType.Square:
                    s = s + "\r\nSide: " + X.ToString("#####0.0 ") + dim;
                    break;

                case HelperShapeType.Triangle:
                    s = s + "\r\nWidth: " + X.ToString("#####0.0 ") + dim;
                    s = s + "\r\nHeight: " + Y.ToString("#####0.0 ") + dim;
                    break;

            }
            // The "000deg" format pads the heading to three digits, so a heading of 5 shows
            // "005deg".
            return s + "\r\nHeading: " + helperShape.Heading.ToString("000deg");
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            // A redraw first removes the previous rotation and offset. Without this the turns
            // would add up: redrawing at 45 degrees after 30 would leave the shape at 75 degrees,
            // not 45.
            if (drawn)
            {
                RotateBy(-currentHeading);
                ReverseOffset();
            }
            drawn = true;
            doDrawing(drawType);
            SetOffset();
            RotateBy((float) helperShape.Heading);
            // The heading is kept so the next Draw can reverse exactly this rotation.
            currentHeading = (float) helperShape.Heading;
            Repaint();
        }

        private void doDrawing(DrawType drawType)
        {
            float x = (float) helperShape.X;
            float y = (float) helperShape.Y;
            float z = (float) helperShape.Z;
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;

                case DrawType.Normal:
                    Pen = new Pen(Brushes.Black, 0.5f);
                    ChildrenPickable = true;
                    drawShape(x, y, z);
                    SetColors();
                    break;

                case DrawType.Selected:
                    float strokeThickness = 0.5f;
                    Pen = new Pen(Brushes.Orange, strokeThickness);
                    ChildrenPickable = true;
                    drawShape(x, y, z);
                    AddCenter();
                    // An arc also gets its full bounding rectangle, because the arc alone does not
                    // show the box that the handles resize.
                    if (helperShape.ShapeType == HelperShapeType.Arc) AddRectangle(-x/2, -y/2, x, y);
                    // ypos places the rotate handle 5 units beyond the shape's top edge. For a
                    // polygon that edge is at radius X/2, for a triangle at its apex -Y, and for
                    // every other shape at -Y/2.
                    double ypos;
                    switch (helperShape.ShapeType)
                    {
                        case HelperShapeType.RegularPolygon:
                            ypos = -(helperShape.X/2 + 5);
                            break;
                        case HelperShapeType.Triangle:
                            ypos = -(helperShape.Y + 5);
                            break;
                        default:
                            ypos = -(helperShape.Y/2 + 5);
                            break;
                    }
                    // Resize handles appear only when this check passes and the shape is unlocked.
                    // The rotate handle below is added in every selected draw.
                    if (G.ProKeyActive && helperShape.LockStatus == LockStatus.Unlocked)
                    {
                        switch (helperShape.ShapeType)
                        {
                            // These shapes resize with ConstrainDrag set and get only the four
                            // edge handles. The other shapes get every bounds handle and a free
                            // drag.
                            case HelperShapeType.Square:
                            case HelperShapeType.Circle:
                            case HelperShapeType.RegularPolygon:
                            case HelperShapeType.Arc:
                                PXUtil.ConstrainDrag = true;
                                addContrainedBoundsHandles();
                                break;
                            default:
                                PBoundsHandle.AddAllBoundsHandlesTo(this);
                                PXUtil.ConstrainDrag = false;
                                break;
                        }
                    }
                    SYRITIAHandle rt = new SYRITIAHandle(layer, this);
                    rt.OffsetBy(0, (float) ypos);
                    AddChild(rt);
                    rt.Draw(DrawType.Selected);
                    break;
            }
        }

        private void AddCenter()
        {
            // The marker's radius scales with size and is capped at 2. X=8 and Y=4 give 1.2, while
            // X=Y=50 gives 10, which is cut to 2.
            double r = (helperShape.X + helperShape.Y)/10;
            if (r > 2) r = 2;
            center = new SYRITIACircle(r, Brushes.Red, null);
            // A triangle sits with its base on y=0 and its apex above, so its middle lies half the
            // node's height up rather than at the origin.
            if (helperShape.ShapeType == HelperShapeType.Triangle) center.OffsetBy(0, -Height/2);
            AddChild(center);
        }

        public override void SetColors()
        {
            base.SetColors();
        }

        private void addContrainedBoundsHandles()
        {
            PBoundsHandle.AddLeftBoundHandleTo(this);
            PBoundsHandle.AddRightBoundHandleTo(this);
            PBoundsHandle.AddTopBoundHandleTo(this);
            PBoundsHandle.AddBottomBoundHandleTo(this);
        }

        private void drawShape(float x, float y, float z)
        {
            switch (helperShape.ShapeType)
            {
                case HelperShapeType.EllipticalArc:
                    // Arcs start at angle 0 and sweep z degrees. In GDI+ that angle is measured
                    // clockwise from the positive x axis.
                    AddArc(-x/2, -y/2, x, y, 0, z);
                    break;
                case HelperShapeType.Arc:
                    AddArc(-x/2, -y/2, x, y, 0, z);
                    break;
                case HelperShapeType.Circle:
                    AddEllipse(-x/2, -y/2, x, y);
                    break;
                case HelperShapeType.Ellipse:
                    AddEllipse(-x/2, -y/2, x, y);
                    break;
                case HelperShapeType.RegularPolygon:
                    // The side count is read from Y. Vertices are spaced 360/sides degrees apart,
                    // and the first vertex is at the top.
                    int sides = (int) helperShape.Y;
                    PointF[] pts = new PointF[sides];
                    double bearing = 360.0/sides;
                    for (int i = 0; i < sides; i++)
                    {
                        pts[i] = getPolygonPoint(i*bearing);
                    }
                    AddPolygon(pts);
                    break;
                case HelperShapeType.Rectangle:
                    AddRectangle(-x/2, -y/2, x, y);
                    break;
                case HelperShapeType.Square:
                    AddRectangle(-x/2, -y/2, x, y);
                    break;
                case HelperShapeType.Triangle:
                    PointF[] pts2 = new PointF[3];
                    // The base runs from -X/2 to X/2 along y=0, and the apex is at (0, -Y), above
                    // the base because screen y grows downward.
                    pts2[0].X = (float) (-helperShape.X)/2;
                    pts2[0].Y = 0;
                    pts2[1].X = 0;
                    pts2[1].Y = (float) (-helperShape.Y);
                    pts2[2].X = (float) helperShape.X/2;
                    pts2[2].Y = 0;
                    AddPolygon(pts2);
                    break;
            }
        }

        /// <summary>
        /// Gives a vertex on the circle of radius X/2 at a bearing measured clockwise from north.
        /// The y value is negated because screen y points down. With X=10, a bearing of 90 gives
        /// (5, 0).
        /// </summary>
        private PointF getPolygonPoint(double bearing)
        {
            double radians = FSConvert.DegreesToRadians(bearing);
            double x = helperShape.X/2*Math.Sin(radians);
            double y = -helperShape.X/2*Math.Cos(radians);
            return new PointF((float) x, (float) y);
        }

        /// <summary>
        /// Runs after a bounds handle drag. It copies the node's new width and height into the
        /// model, but a polygon keeps Y as its side count and only takes X.
        /// </summary>
        public override void EndResizeBounds()
        {
            switch (helperShape.ShapeType)
            {
                case HelperShapeType.RegularPolygon:
                    helperShape.X = Width;
                    break;
                case HelperShapeType.Square:
                case HelperShapeType.Rectangle:
                case HelperShapeType.Triangle:
                case HelperShapeType.Ellipse:
                case HelperShapeType.Circle:
                case HelperShapeType.Arc:
                case HelperShapeType.EllipticalArc:
                    helperShape.X = Width;
                    helperShape.Y = Height;
                    break;
            }
            // The centre of the global bounds becomes an offset from the reference point. Y is
            // flipped because screen y grows southward, while the offset counts northward as
            // positive.
            PointF center = PUtil.CenterOfRectangle(GlobalBounds);
            PointD off = new PointD
            {
                X = center.X - G.ReferenceOffset.X,
                Y = G.ReferenceOffset.Y - center.Y
            };
            helperShape.Position = FSCoordMath.IncrementCoordinatesByOffsetXY(G.ReferencePoint, off, FSEnvironment.CoordMathMethod);
            // Redrawing as selected rebuilds the geometry and handles at the new size before the
            // base class finishes the resize.
            Draw(DrawType.Selected);
            base.EndResizeBounds();
        }
    }
}
