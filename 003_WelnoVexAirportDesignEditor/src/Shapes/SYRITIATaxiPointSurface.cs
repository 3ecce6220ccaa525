/*
 * Draws the paved surface where taxiway paths meet at one taxiway point. The drawing has three
 * parts: a filled outline polygon on this node, edge and centre markings in a separate markings
 * layer, and ground lights as child nodes. Each Normal draw rebuilds all of it from the point's
 * linked paths. SetUpLinkList builds sorted link specs and GetJunctionColor picks the fill. The
 * point then gets a butt-end cap for a lone non-runway link, nothing for two in-line links, or
 * otherwise a polygon walked pairwise around neighbouring links with Bezier fillets. SetColors
 * shows the markings by day and the lights by night. Undo and redo move snapshot instances between
 * the inherited stacks.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using UMD.HCIL.Piccolo.Nodes;
using Color = System.Drawing.Color;
using Pen = System.Drawing.Pen;
using PointF = System.Drawing.PointF;
using UMD.HCIL.Piccolo;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIATaxiPointSurface : SYRITIAShapeBase
    {
        /// <summary>
        /// Scenery record for this point; its Index is compared with a path's PathStart to tell
        /// which end of that path this junction is.
        /// </summary>
        private readonly TaxiwayPoint taxiPoint;
        /// <summary>
        /// Shape taken from taxiPoint.Tag; its Items are the connected path shapes that drive every
        /// redraw.
        /// </summary>
        private readonly SYRITIATaxiPoint syritiaTaxiPoint;
        /// <summary>
        /// Edge and centre light colours are lightened by G.NightDarkenFactor in Constructor,
        /// before the first Draw creates any lights.
        /// </summary>
        private Color edgeLightColor;
        private Color centerLightColor;
        /// <summary>
        /// Snapshot that Do, Undo and Redo push onto and pop from the undo and redo stacks.
        /// </summary>
        private SYRITIATaxiPointSurface currentState;
        /// <summary>
        /// Number of links read from Items at the start of each full draw. It stays at the original
        /// count even after DrawJunctionFull appends the first spec again to close the loop.
        /// </summary>
        private int linkCount;

        /// <summary>
        /// Layer found for ShapeType.JunctionMarkings. Markings lives there rather than under this
        /// node, so Draw must move it by this node's offset itself.
        /// </summary>
        public PLayer MarkingsLayer;
        /// <summary>
        /// Rebuilt and sorted on every full draw; GeneratePolyPoints pairs its neighbouring
        /// entries.
        /// </summary>
        private readonly List<SYRITIATaxiLinkSpec> linkSpecList = new List<SYRITIATaxiLinkSpec>();
        public readonly PPath Markings = new PPath();
        /// <summary>
        /// Light nodes are children of this node, so they move with it without separate offsetting.
        /// </summary>
        private readonly PPath lights = new PPath();
        /// <summary>
        /// Outline points collected around the junction, in the order of the sorted links.
        /// </summary>
        private List<PointF> centerPolyPoints = new List<PointF>();
        private List<PointF> markingPoints = new List<PointF>();
        /// <summary>
        /// Stays light gray until GetJunctionColor sets it during the first Normal draw.
        /// </summary>
        private Color junctionColor = Color.LightGray;
        private int segmentCount = 10;
        private double tension = 0.75;

        /// <summary>
        /// Used by SaveState for snapshots; it sets no point, layer or drawing.
        /// </summary>
        public SYRITIATaxiPointSurface() { }

        /// <summary>
        /// taxiPoint.Tag must hold a SYRITIATaxiPoint, or the cast throws InvalidCastException.
        /// </summary>
        public SYRITIATaxiPointSurface(TaxiwayPoint taxiPoint)
        {
            sceneryObject = taxiPoint;
            this.taxiPoint = taxiPoint;
            syritiaTaxiPoint = (SYRITIATaxiPoint) taxiPoint.Tag;
            displayName = taxiPoint.Name;
            // Starting undrawn makes the first Draw skip reversing an offset that was never
            // applied.
            drawn = false;
            IsDraggable = false;
            shapeType = ShapeType.TaxiPointSurface;
            Constructor();
        }

        /// <summary>
        /// Picking is off for this node and its children, so the surface never becomes the target
        /// of a pick.
        /// </summary>
        private void Constructor()
        {
            Pickable = false;
            ChildrenPickable = false;
            // The layers are set up first, so Markings is already in the markings layer when the
            // first Draw fills it and offsets it.
            SetupDrawingLayers();
            // The light colours are set before the first Draw, so lights made during construction
            // use them.
            edgeLightColor = ControlPaint.Light(Color.Blue, G.NightDarkenFactor);
            centerLightColor = ControlPaint.Light(Color.Green, G.NightDarkenFactor);
            Draw(DrawType.Normal);
            G.Layers.AssignLayer(this);

        }
        #region - Undo/Redo
        /// <summary>
        /// Saves a snapshot onto the undo stack and clears redo, because a new action ends any redo
        /// history.
        /// </summary>
        public override void Do(bool cascade)
        {
            SaveState();
            undoStack.Push(currentState); 
            redoStack.Clear();
        }

        /// <summary>
        /// Does nothing when the undo stack is empty. Otherwise the present state goes to redo and
        /// the popped snapshot becomes current.
        /// </summary>
        public override void Undo(bool cascade)
        {
            if (undoStack.Count > 0)
            {
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIATaxiPointSurface)undoStack.Pop();
                RestoreState();
            }
        }

        /// <summary>
        /// Mirror of Undo: the present state goes to undo and the popped redo snapshot becomes
        /// current; an empty redo stack is ignored.
        /// </summary>
        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIATaxiPointSurface)redoStack.Pop();
                RestoreState();
            }
        }

        /// <summary>
        /// The snapshot is a new instance built by the parameterless constructor, so it carries
        /// none of this node's field values.
        /// </summary>
        public override void SaveState()
        {
            currentState = new SYRITIATaxiPointSurface();
        }

        public override void RestoreState()
        {
        }
        #endregion - Undo/Redo

        /// <summary>
        /// On a redraw, the previous offset is taken off this node and off Markings before drawing,
        /// and then the new offset is put back on both. For example, with an offset of (100,50),
        /// Markings first moves by (-100,-50) and then by (+100,+50), so offsets never pile up
        /// across redraws.
        /// </summary>
        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            if (drawn)
            {
                ReverseOffset();
                Markings.OffsetBy(-Offset.X, -Offset.Y);
            }
            drawn = true;
            DoDrawing(drawType);
            SetOffset();
            Markings.OffsetBy(Offset.X, Offset.Y);
            AddChild(lights);
            Repaint();
            // Runs last, so the fill and the choice of visible markings or lights match the
            // current G.Night.
            SetColors();
        }

        /// <summary>
        /// By day the markings show and the lights hide; at night it is the reverse. The fill is
        /// darkened at night through SetBrush.
        /// </summary>
        public override void SetColors()
        {
            SetBrush(junctionColor, G.Night, G.NightDarkenFactor);
            Pen = null;
            Markings.Visible = !G.Night;
            lights.Visible = G.Night;
        }

        /// <summary>
        /// Hidden clears markings and lights but leaves the outline polygon. Draw types other than
        /// Normal and Hidden change nothing here.
        /// </summary>
        private void DoDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Normal:
                    DrawJunctionFull();
                    break;
                case DrawType.Hidden:
                    Markings.RemoveAllChildren();
                    lights.RemoveAllChildren();
                    break;
            }
        }

        /// <summary>
        /// The new shape with ShapeType JunctionMarkings serves only as the key for looking up the
        /// markings layer.
        /// </summary>
        private void SetupDrawingLayers()
        {
            G.Layers.AssignLayer(this);
            MarkingsLayer = G.Layers.GetLayer(new SYRITIAShapeBase{ShapeType = ShapeType.JunctionMarkings});
            MarkingsLayer.AddChild(Markings);
        }

        /// <summary>
        /// Drawing the junction node starts here.
        /// Individual methods are used for drawing each component of the junction.
        /// </summary>
        private void DrawJunctionFull()
        {
            // Markings and lights are cleared on every Normal draw, so children from an earlier
            // draw never pile up.
            linkCount = syritiaTaxiPoint.Items.Count;
            Markings.RemoveAllChildren();
            lights.RemoveAllChildren();

            // With no links, the earlier markings and lights are already gone and no outline is
            // added.
            if (linkCount == 0)
            {
                return; // there should be at least one link - something is wrong
            }
            // The link list must be built before GetJunctionColor, which reads its headings and
            // surfaces.
            SetUpLinkList();
            GetJunctionColor();
            Brush = new SolidBrush(junctionColor);
            // A single runway link is not capped; it falls through to the general branch below.
            if (linkCount == 1 && linkSpecList[0].Path.PathType != TaxiPathType.Runway)
            {
                DrawButtEnd();
            }
            else if (linkCount == 2 && U.LinksInLine(linkSpecList[0].Heading, linkSpecList[1].Heading))
            {
                // skip this segment - it will be covered by the adjacent taxipoint
                return;
            }
            else
            {
                centerPolyPoints = new List<PointF>();
                // Appending the first spec again lets the last link pair with the first. With 3
                // links the loop visits pairs (0,1), (1,2) and (2,0). SetUpLinkList clears this
                // extra entry on the next draw.
                linkSpecList.Add(linkSpecList[0]);
                for (int i = 0; i < linkCount; i++)
                {
                    GeneratePolyPoints(i, i + 1);
                }
                int n = centerPolyPoints.Count;
                // A polygon needs at least three points. Skipped pairs or a failed intersection
                // can leave fewer.
                if (n > 2)
                {
                    AddPolygon(centerPolyPoints.ToArray());
                }
                DrawCenterMarkings();
                DrawCenterLights();
            }
        }

        /// <summary>
        /// Adds the polygon points between two neighbouring links, measuring the angle change clockwise
        /// from the first link to the second. Links in line are joined directly; angles below 175 degrees
        /// use the inside fillet, larger angles the outside fillet.
        /// </summary>
        private void GeneratePolyPoints(int i, int j)
        {
            // Handles one neighbouring pair: it adds outline points and, for fillets, the edge
            // marking and edge lights between the two links.
            SYRITIATaxiLinkSpec linkSpec1 = linkSpecList[i];
            SYRITIATaxiLinkSpec linkSpec2 = linkSpecList[j];
            // A second link shorter than 5 adds nothing for this pair: no points, no marking and
            // no lights.
            if (linkSpec2.SyritiaPath.Length < 5)
            {
                return; // to get rid of microscopic links
            }
            // In-line links are joined by a straight edge between their reference points, with no
            // fillet.
            if (U.LinksInLine(linkSpec1.Heading, linkSpec2.Heading))
            {
                linkSpec1.LinkEndLine.End = linkSpec1.RightReferencePoint;
                linkSpec2.LinkEndLine.Start = linkSpec2.LeftReferencePoint;
                centerPolyPoints.Add(linkSpec1.RightReferencePoint);
                centerPolyPoints.Add(linkSpec2.LeftReferencePoint);
            }
            else
            {
                double angle;
                // The angle is measured clockwise from link 1 to link 2 and lies in 0 to 360. For
                // example, headings 300 and 30 give 30 + 360 - 300 = 90.
                if (linkSpec2.Heading >= linkSpec1.Heading)
                {
                    angle = linkSpec2.Heading - linkSpec1.Heading;
                }
                else
                {
                    angle = linkSpec2.Heading + 360 - linkSpec1.Heading;
                }
                // find the center of the fillet points
                var intersect = new PointF(0, 0);
                // The fillet's control point is where link 1's right edge crosses link 2's left
                // edge. If the edges don't intersect, this pair adds nothing.
                if (FSMath.LinesIntersect(linkSpec1.RightEdge.Start, linkSpec1.RightEdge.End, linkSpec2.LeftEdge.Start,
                                          linkSpec2.LeftEdge.End, ref intersect))
                {
                    if (angle < 175)
                    {
                        DrawInsideFillet(linkSpec1, linkSpec2, intersect, angle);
                    }
                    else
                    {
                        DrawOutsideFillet(linkSpec1, linkSpec2, intersect, angle);
                    }
                }
            }
        }

        /// <summary>
        /// Angles below 175 degrees have an intersection of the link edges to the outside - the control points are bent backward along the links.
        /// The back point of each link depends on whether the node at the link's far end is a straight through point.
        /// </summary>
        private void DrawInsideFillet(SYRITIATaxiLinkSpec linkSpec1, SYRITIATaxiLinkSpec linkSpec2, PointF intersect,
                                      double angle)
        {
            var polyPoints = new List<PointF>();
            var isStraightThru = true;
            // Since this is only called for angles below 175, turningTight marks the band from 165
            // to 175.
            bool turningTight = angle > 165;

            SYRITIATaxiPoint taxiPoint;
            // When this point is the path's start, the node at the far end is EndNode, otherwise
            // StartNode. That node's IsStraightThru sets where the back point sits.
            if (linkSpec1.SyritiaPath.EndNode.ShapeType == ShapeType.TaxiPoint)
            {
                if (this.taxiPoint.Index == linkSpec1.Path.PathStart) 
                    taxiPoint = (SYRITIATaxiPoint)linkSpec1.SyritiaPath.EndNode;
                else
                    taxiPoint = (SYRITIATaxiPoint)linkSpec1.SyritiaPath.StartNode;
                isStraightThru = taxiPoint.IsStraightThru;
            }
            else 
                isStraightThru = false;  // points to runway or taxiway
            
            // The back point lies on the right edge of link 1; the matching one for link 2 is
            // taken from its left edge.
            PointF backPoint1 = linkSpec1.RightBackPoint(intersect, isStraightThru, turningTight);

            if (linkSpec2.SyritiaPath.EndNode.ShapeType == ShapeType.TaxiPoint)
            {
                if (this.taxiPoint.Index == linkSpec2.Path.PathStart) taxiPoint = (SYRITIATaxiPoint)linkSpec2.SyritiaPath.EndNode;
                else taxiPoint = (SYRITIATaxiPoint)linkSpec2.SyritiaPath.StartNode;
                isStraightThru = taxiPoint.IsStraightThru;
            }
            else isStraightThru = false;  // points to runway or taxiway
   
            PointF backPoint2 = linkSpec2.LeftBackPoint(intersect, isStraightThru, turningTight);
            // Records where each link's end line stops, at the start of the fillet.
            linkSpec1.LinkEndLine.End = backPoint1;
            linkSpec2.LinkEndLine.Start = backPoint2;
            PointF setback1 = FSMath.TerminalPoint(backPoint1, 1, FSMath.BoxBearing(linkSpec1.Heading - 90));
            PointF setback2 = FSMath.TerminalPoint(backPoint2, 1, FSMath.BoxBearing(linkSpec2.Heading + 90));
            PointF setbackInter1 = FSMath.TerminalPoint(intersect, 1, FSMath.BoxBearing(linkSpec1.Heading - 90));
            PointF setbackInter2 = FSMath.TerminalPoint(intersect, 1, FSMath.BoxBearing(linkSpec2.Heading + 90));
            // Quadratic Bezier from back point to back point, with the edge intersection as
            // control point; its points are appended to the outline in order.
            PointF[] curvePoints = SYRITIAShapeHelper.BezierPoints(backPoint1, intersect, backPoint2, SYRITIAShapeHelper.PointsPerCurve);
            foreach (PointF pt in curvePoints)
                centerPolyPoints.Add(pt);
            // The edge marking and the edge lights share the same fillet end points as the outline
            // curve.
            DrawEdgeMarking(intersect, backPoint1, backPoint2, linkSpec1, linkSpec2);
            DrawEdgeLights(intersect, backPoint1, backPoint2, linkSpec1, linkSpec2);
        }

        /// <summary>
        /// This is the case when the logical intersect between the two links is outside the two links.
        /// We draw an outside curve between the reference points of the links, with the logical intersect as control point.
        /// </summary>
        private void DrawOutsideFillet(SYRITIATaxiLinkSpec linkSpec1, SYRITIATaxiLinkSpec linkSpec2, PointF intersect,
                                       double angle)
        {
            var polyPoints = new List<PointF>();
            // basic curve construction
            var A = linkSpec1.RightReferencePoint;
            var B = linkSpec2.LeftReferencePoint;
            linkSpec1.LinkEndLine.End = A;
            linkSpec2.LinkEndLine.Start = B;
            foreach(PointF p in SYRITIAShapeHelper.BezierPoints(A, intersect, B, SYRITIAShapeHelper.PointsPerCurve))
                centerPolyPoints.Add(p);
            DrawEdgeMarking(intersect, A, B, linkSpec1, linkSpec2);
            DrawEdgeLights(intersect, A, B, linkSpec1, linkSpec2);
        }

        /// <summary>
        /// This method draws the single, non-center, lines around the junction for the line type being
        /// represented, Yellow or White.
        /// It draws the fillets at the setback ends.
        /// </summary>
        private void DrawEdgeMarking(PointF intersect, PointF setback1, PointF setback2, SYRITIATaxiLinkSpec linkSpec1,
                                     SYRITIATaxiLinkSpec linkSpec2)
        {
            // Selects the edge line of each path that faces this junction: the right edge when
            // this point is the path's start, the left edge otherwise.
            TaxiPathLine l1, l2;
            Pen pen;

            if (U.NodeIsStart(linkSpec1.Path, taxiPoint))
                l1 = linkSpec1.Path.RightEdge;
            else
                l1 = linkSpec1.Path.LeftEdge;
            if (U.NodeIsStart(linkSpec2.Path, taxiPoint))
                l2 = linkSpec2.Path.RightEdge;
            else
                l2 = linkSpec2.Path.LeftEdge;
            // No marking is drawn unless at least one facing edge is Yellow or White. The pen
            // comes from the first link's path type and edge line l1.
            if (l1 == TaxiPathLine.Yellow || l2 == TaxiPathLine.Yellow)
                pen = U.EdgeMarkingPen(linkSpec1.Path.PathType, l1);
            else if (l1 == TaxiPathLine.White || l2 == TaxiPathLine.White)
                pen = U.EdgeMarkingPen(linkSpec1.Path.PathType, l1);
            else return;
            // Unfilled curve from setback1 through the control point intersect to setback2, added
            // to the markings layer.
            var curve = SYRITIAShapeHelper.BezierCurve(setback1, intersect, setback2);
            curve.Pen = pen;
            curve.Brush = null;
            Markings.AddChild(curve);
        }

        /// <summary>
        /// Handles marking the center markings.
        /// </summary>
        private void DrawCenterMarkings()
        {
            // Visits every pair of the original links, i < j, not only neighbours. The trailing
            // duplicate spec is excluded because the loop stops at linkCount.
            for (int i = 0; i < linkCount; i++)
            {
                for (int j = i + 1; j < linkCount; j++)
                {
                    SYRITIATaxiLinkSpec linkSpec1 = linkSpecList[i];
                    SYRITIATaxiLinkSpec linkSpec2 = linkSpecList[j];
                    double angle;
                    if (linkSpec2.Heading >= linkSpec1.Heading)
                    {
                        angle = linkSpec2.Heading - linkSpec1.Heading;
                    }
                    else
                    {
                        angle = linkSpec2.Heading + 360 - linkSpec1.Heading;
                    }
                    // A centre curve is drawn when either path has a centre line and the clockwise
                    // angle is over 45. The control point is the junction origin. For example,
                    // headings 0 and 30 give 30, so no curve; 0 and 90 give 90, so a curve is
                    // drawn.
                    if ((linkSpec1.Path.CenterLine || linkSpec2.Path.CenterLine) && angle > 45)
                    {
                        var curve = SYRITIAShapeHelper.BezierCurve(linkSpec1.CenterSetback, new PointF(0, 0),
                                                               linkSpec2.CenterSetback);
                        curve.Pen = DrawingHelper.TaxiCenterMarkingsPen;
                        curve.Brush = null;
                        Markings.AddChild(curve);
                    }
                }
            }
        }

        /// <summary>
        /// Lights need both facing edges to be lit. One 0.5 light goes at each fillet end and none
        /// along the curve.
        /// </summary>
        private void DrawEdgeLights(PointF intersect, PointF setback1, PointF setback2, SYRITIATaxiLinkSpec linkSpec1,
                                    SYRITIATaxiLinkSpec linkSpec2)
        {
            bool lighted;
            if (U.NodeIsStart(linkSpec1.Path, taxiPoint))
                lighted = linkSpec1.Path.RightEdgeLighted;
            else
                lighted = linkSpec1.Path.LeftEdgeLighted;
            bool lighted2;
            if (U.NodeIsStart(linkSpec2.Path, taxiPoint))
                lighted2 = linkSpec2.Path.RightEdgeLighted;
            else
                lighted2 = linkSpec2.Path.LeftEdgeLighted;
            if (!lighted || !lighted2) return;
            var gl = new SYRITIAGroundLight(edgeLightColor, 0.5f);
            gl.OffsetBy(setback1.X, setback1.Y);
            lights.AddChild(gl);
            gl = new SYRITIAGroundLight(edgeLightColor, 0.5f);
            gl.OffsetBy(setback2.X, setback2.Y);
            lights.AddChild(gl);
        }

        /// <summary>
        /// Uses the same pairing and the over-45 rule as DrawCenterMarkings, keyed on centre-line
        /// lighting.
        /// </summary>
        private void DrawCenterLights()
        {
            for (int i = 0; i < linkCount; i++)
            {
                for (int j = i + 1; j < linkCount; j++)
                {
                    SYRITIATaxiLinkSpec linkSpec1 = linkSpecList[i];
                    SYRITIATaxiLinkSpec linkSpec2 = linkSpecList[j];
                    double angle;
                    if (linkSpec2.Heading >= linkSpec1.Heading)
                    {
                        angle = linkSpec2.Heading - linkSpec1.Heading;
                    }
                    else
                    {
                        angle = linkSpec2.Heading + 360 - linkSpec1.Heading;
                    }
                    if ((linkSpec1.Path.CenterLineLighted || linkSpec2.Path.CenterLineLighted) && angle > 45)
                    {
                        int n = 6;
                        // A 0.25 centre light goes at each point that BezierPoints returns for n =
                        // 6 along the centre curve.
                        PointF[] curvePoints = SYRITIAShapeHelper.BezierPoints(linkSpec1.CenterSetback, new PointF(0, 0), linkSpec2.CenterSetback, n);
                        foreach (PointF pt in curvePoints)
                        {
                            var light = new SYRITIAGroundLight(centerLightColor, 0.25f);
                            light.OffsetBy(pt.X, pt.Y);
                            lights.AddChild(light);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// All this handles is the case when a taxiway or runway terminates at a taxipoint, and
        /// there are not any other linkages to that node.
        /// </summary>
        /// <returns> the butt end's "back" point. </returns>
        private PointF DrawButtEnd()
        {
            // Always returns the origin; DrawJunctionFull ignores the result.
            Markings.RemoveAllChildren();
            lights.RemoveAllChildren();
            SYRITIATaxiLinkSpec linkSpec = linkSpecList[0];
            PointF[] Point = new PointF[4];
            // we have half the width of the link path
            double w = linkSpec.Path.Width / 2;
            if (DefinedUnits.Dimension == DimensionUnits.Feet)
                w /= 3.28084f;
            double heading = linkSpec.Heading;
            PointF P0 = new PointF(0, 0);

            // Two corners sit w out at nearly right angles (±88°) to the heading. Two more sit
            // w·√2 out at ±135°, behind the point, which closes a square-like cap.
            double h1 = FSMath.BoxBearing(heading - 88);
            double h2 = FSMath.BoxBearing(heading + 88);
            double hx1 = FSMath.BoxBearing(heading + 135);
            double hx2 = FSMath.BoxBearing(heading - 135);

            Point[0] = FSMath.TerminalPoint(P0, w, h1);
            Point[1] = FSMath.TerminalPoint(P0, w, h2);
            Point[2] = FSMath.TerminalPoint(P0, Math.Sqrt(w * w * 2), hx1);
            Point[3] = FSMath.TerminalPoint(P0, Math.Sqrt(w * w * 2), hx2);
            AddPolygon(Point);
            TaxiwayPath path = linkSpec.Path;
            if (path.PathType != TaxiPathType.Runway)
            {
                // The path's left and right depend on its direction. When this point is the path
                // end, the two edge lines and the edge-light corners are swapped.
                bool isStart = (taxiPoint.Index == path.PathStart);
                float[] dashPattern = new float[2] { 10, 10 };
                float w2 = (float)path.Width / 2;
                float x = 0.45f;
                if (DefinedUnits.Dimension == DimensionUnits.Feet)
                    w2 /= 3.28084f;
                PPath p0, p01;
                if (isStart)
                {
                    p0 = PPath.CreateLine(Point[0].X, Point[0].Y, Point[3].X, Point[3].Y);
                    p01 = PPath.CreateLine(Point[1].X, Point[1].Y, Point[2].X, Point[2].Y);
                    if (path.LeftEdgeLighted)
                    {
                        var gl = new SYRITIAGroundLight(edgeLightColor, 0.5f);
                        gl.OffsetBy(Point[0].X, Point[0].Y);
                        lights.AddChild(gl);
                    }
                    if (path.RightEdgeLighted)
                    {
                        var gl = new SYRITIAGroundLight(edgeLightColor, 0.5f);
                        gl.OffsetBy(Point[1].X, Point[1].Y);
                        lights.AddChild(gl);
                    }
                } // reverse it
                else
                {
                    p01 = PPath.CreateLine(Point[0].X, Point[0].Y, Point[3].X, Point[3].Y);
                    p0 = PPath.CreateLine(Point[1].X, Point[1].Y, Point[2].X, Point[2].Y);
                    if (path.LeftEdgeLighted)
                    {
                        var gl = new SYRITIAGroundLight(edgeLightColor, 0.5f);
                        gl.OffsetBy(Point[1].X, Point[1].Y);
                        lights.AddChild(gl);
                    }
                    if (path.RightEdgeLighted)
                    {
                        var gl = new SYRITIAGroundLight(edgeLightColor, 0.5f);
                        gl.OffsetBy(Point[0].X, Point[0].Y);
                        lights.AddChild(gl);
                    }
                }
                // The centre light is not offset, so it sits at the junction origin.
                if (path.CenterLineLighted)
                {
                    var gl = new SYRITIAGroundLight(centerLightColor, 0.25f);
                    lights.AddChild(gl);
                }

                p0.Brush = null;
                p0.Pen = U.EdgeMarkingPen(path.PathType, path.LeftEdge);
                p01.Pen = U.EdgeMarkingPen(path.PathType, path.RightEdge);
                p01.Brush = null;
                Markings.AddChild(p0);
                Markings.AddChild(p01);
                ChildrenPickable = false;
            }
            return P0;
        }

        /// <summary>
        /// the syritiaTaxipoint.Items as a list - used to calculate the colors, and the actual taxipoint item angles
        /// </summary>
        private void SetUpLinkList()
        {
            // create the linkSpecList - the localized link information for each path
            linkSpecList.Clear();
            // Every item must be a SYRITIATaxipath, or the cast throws. Each link's bearing is
            // measured out from this point.
            foreach (SYRITIAShapeBase item in syritiaTaxiPoint.Items)
            {
                var path = (SYRITIATaxipath)item;
                var tsObject = path.SceneryObject;
                double bearing = 0;
                bearing = path.Bearing(syritiaTaxiPoint);
                var linkSpec = new SYRITIATaxiLinkSpec((TaxiwayPath)tsObject, bearing);
                linkSpecList.Add(linkSpec);
            }
            // Sorting by the spec's own comparison fixes the neighbour order that the fillet walk
            // and GetJunctionColor depend on.
            linkSpecList.Sort();
        }

        private void GetJunctionColor()
        {
            // The colour stays transparent when every link is a stand or stand-with-arm, since
            // those links are ignored.
            junctionColor = Color.Transparent;
            var specList = new List<SYRITIATaxiLinkSpec>();
            foreach (var spec in linkSpecList)
            {
                if (spec.Path.PathType == TaxiPathType.Stand || spec.Path.PathType == TaxiPathType.StandWithArm)
                    continue;
                specList.Add(spec);
            }
            int j = specList.Count;
            if (j == 0)
                return;
            if (j == 1) // no color change for single links
            {
                junctionColor = SYRITIAShapeHelper.SurfaceColor(specList[0].Path.Surface);
            }
            else
            {
                // Scans from the end of the sorted list for the last link with a heading below
                // 270. For example, headings 90, 200 and 300 give the surface of the 200 link.
                for (int i = j - 1; i >= 0; i--)
                {
                    if (specList[i].Heading < 270)
                    {
                        junctionColor = SYRITIAShapeHelper.SurfaceColor(specList[i].Path.Surface);
                        return;
                    }
                }
                // if we detect no link heading less than 270, use the first link heading
                junctionColor = SYRITIAShapeHelper.SurfaceColor(specList[0].Path.Surface);
            }
        }
    }
}
