/*
 * Draws the surface of one taxiway path between two node shapes as a four-corner polygon, with
 * edge and centre markings for day and lights for night. Geometry is built in a local frame with
 * the start node at the origin, Y along the path and X across its width. Draw then translates the
 * shape to the start node's offset and rotates it by the start-to-end bearing, undoing the
 * previous transform first. Where a node joins several paths, the link specs of its paths are
 * sorted, this path's neighbours are found, and edge intersections trim the corners. Undo and redo
 * snapshot only the bearing and length.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Helpers;
using Flightsim = WelnoVex.Flightsim;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using SceneryObject = WelnoVex.Flightsim.Scenery.SceneryObject;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;
using UMD.HCIL.Piccolo.Util;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable()]
    public class SYRITIATaxipathSurface : SYRITIAShapeBase
    {
        /// <summary>
        /// These are the scenery records of the two nodes. Draw compares the start position's
        /// latitude and longitude with the cached values to decide whether the shape must be moved.
        /// </summary>
        private SceneryObject.SceneryBase startPosition = new SceneryObject.SceneryBase();
        private SceneryObject.SceneryBase endPosition;
        private PPath markings = new PPath();
        private PPath lights = new PPath();
        private PPath leftLights = new PPath();
        private PPath rightLights = new PPath();
        private PPath centerLights = new PPath();

        /// <summary>
        /// Width, type, edge and centre flags, lighting flags and surface all come from this
        /// record. It is also the identity used to find this path among a node's link specs.
        /// </summary>
        private readonly AirportRecord.TaxiwayPath taxipath;
        /// <summary>
        /// Holds the undo/redo snapshot; only alpha and length are copied into it.
        /// </summary>
        private SYRITIATaxipathSurface currentState;
        /// <summary>
        /// This is the bearing last passed to RotateBy. Draw rotates by its negative before
        /// computing a new one, so rotations do not pile up.
        /// </summary>
        private double alpha;
        private SYRITIAShapeBase endNode;
        /// <summary>
        /// Distance between the node offsets; the end corners sit at this Y.
        /// </summary>
        private float length;
        private SYRITIAShapeBase startNode;
        /// <summary>
        /// Polygon corners in the local frame: left corners take +X and right corners take -X. At
        /// the end node the right neighbour sets endLeftPoint and the left neighbour sets
        /// endRightPoint.
        /// </summary>
        private PointF startLeftPoint;
        private PointF endLeftPoint;
        private PointF endRightPoint;
        private PointF startRightPoint;
        /// <summary>
        /// Only Y is used. DrawMarkings sets it as the mean of the left and right corner Y values
        /// and DrawLights reads it, so markings must be drawn first.
        /// </summary>
        private PointF _startCenterPoint;
        private PointF _endCenterPoint;
        private List<SYRITIATaxiLinkSpec> startNodeLinkSpecList;
        private List<SYRITIATaxiLinkSpec> endNodeLinkSpecList;

        /// <summary>
        /// These hold the neighbour and own link specs for the node being processed.
        /// SetUpLeftAndRightLinkSpecs sets them and the edge methods read them; the end node's pass
        /// overwrites the start node's values.
        /// </summary>
        private SYRITIATaxiLinkSpec leftLinkSpec;

        private SYRITIATaxiLinkSpec rightLinkSpec;

        private SYRITIATaxiLinkSpec thisLinkSpec;
        private float _widthInMeters;

        /// <summary>
        /// SaveState uses this constructor for snapshots; taxipath and the nodes stay unset, so
        /// only alpha and length are meaningful on such an instance.
        /// </summary>
        public SYRITIATaxipathSurface()
        {
        }

        public SYRITIATaxipathSurface(
            AirportRecord.TaxiwayPath pTaxipath,
            SYRITIAShapeBase pStartNode,
            SYRITIAShapeBase pEndNode)
        {
            sceneryObject = pTaxipath;
            startNode = pStartNode;
            endNode = pEndNode;
            taxipath = pTaxipath;
            startPosition = pStartNode.SceneryObject;
            endPosition = pEndNode.SceneryObject;
            drawn = false;

            IsDraggable = false;
            Pickable = false;

            shapeType = Enumerations.ShapeType.TaxiPathSurface;

            G.Layers.AssignLayer(this);
        }

        public int EndIndex
        {
            get { return taxipath.PathEnd; }
            set { taxipath.PathEnd = value; }
        }

        public SYRITIAShapeBase EndNode
        {
            get { return endNode; }
            set { endNode = value; }
        }

        public SceneryObject.SceneryBase EndPosition
        {
            get { return endPosition; }
            set { endPosition = value; }
        }

        public int StartIndex
        {
            get { return taxipath.PathStart; }
            set { taxipath.PathStart = value; }
        }

        public SYRITIAShapeBase StartNode
        {
            get { return startNode; }
            set { startNode = value; }
        }

        public SceneryObject.SceneryBase StartPosition
        {
            get { return startPosition; }
            set { startPosition = value; }
        }

        /// <summary>
        /// Pushes the current bearing and length as an undo step and clears the redo history,
        /// because a new action makes those steps unreachable.
        /// </summary>
        public override void Do(bool cascade)
        {
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        /// <summary>
        /// With an empty stack nothing happens. Otherwise the current values go to the redo stack
        /// and the popped snapshot's fields are copied back, with no redraw here. The cast requires
        /// every entry to be a SYRITIATaxipathSurface.
        /// </summary>
        public override void Undo(bool cascade)
        {
            if (undoStack.Count > 0)
            {
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIATaxipathSurface) undoStack.Pop();
                RestoreState();
            }
        }

        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIATaxipathSurface) redoStack.Pop();
                RestoreState();
            }
        }

        public override void SaveState()
        {
            // A new object is created each time, so snapshots already pushed are not altered by
            // later saves.
            currentState = new SYRITIATaxipathSurface
            {
                alpha = alpha,
                length = length
            };
        }

        public override void RestoreState()
        {
            alpha = currentState.alpha;
            length = currentState.length;
        }

        public override void Draw(Enumerations.DrawType drawType)
        {
            base.Draw(drawType);

            // On a redraw the old rotation is undone, and so is the old translation when the start
            // node has moved. Both are then applied fresh below rather than stacked.
            if (drawn)
            {
                RotateBy((float) -alpha);

                if ((startPosition.Position.Latitude.Decimal != currentLatitude) ||
                    (startPosition.Position.Longitude.Decimal != currentLongitude))
                {
                    TranslateBy(-Offset.X, -Offset.Y);
                }
            }

            drawn = true;

            // Example: offsets (0,0) and (30,40) give a length of 50, so the end corners sit at Y
            // 50.
            length = (float) PUtil.DistanceBetweenPoints(startNode.Offset, endNode.Offset);

            DoDrawing(drawType);

            // Translates only when the start position differs from the cached one, then caches it;
            // an unmoved node keeps the translation it already has.
            if ((startPosition.Position.Latitude.Decimal != currentLatitude) ||
                (startPosition.Position.Longitude.Decimal != currentLongitude))
            {
                Offset = startNode.Offset;
                TranslateBy(Offset.X, Offset.Y);

                currentLatitude = startPosition.Position.Latitude.Decimal;
                currentLongitude = startPosition.Position.Longitude.Decimal;
            }

            // Rotation comes after the geometry and translation, turning the local frame by the
            // start-to-end bearing.
            alpha = Flightsim.Helpers.FSMath.BearingBetweenPoints2D(startNode.Offset, endNode.Offset);
            RotateBy((float) alpha);

            Repaint();
        }

        private void DoDrawing(Enumerations.DrawType drawType)
        {
            // Only Normal builds geometry; Hidden, Selected, Night and any other type leave the
            // children as they are.
            ChildrenPickable = false;

            switch (drawType)
            {
                case Enumerations.DrawType.Hidden:
                    break;
                case Enumerations.DrawType.Normal:
                    DrawNormal();
                    break;
                case Enumerations.DrawType.Selected:
                    break;
                case Enumerations.DrawType.Night:
                    break;
            }
        }

        private void DrawNormal()
        {
            // A zero width skips the polygon, markings, lights and colours entirely.
            if(taxipath.Width == 0)
                return;

            _widthInMeters = (float)taxipath.Width;

            // Widths in feet are converted to meters: a 75 ft path becomes about 22.86 m, or 11.43
            // m either side of the centre.
            if (Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Feet)
            {
                _widthInMeters /= 3.28084f;
            }

            // Order matters, because markings and lights read the corner Y values that the surface
            // step leaves behind.
            DrawSurface();

            DrawMarkings(length);

            DrawLights(length);

            SetColors();
        }

        private void DrawSurface()
        {
            // Corners are reset to the origin; a node with no connected paths leaves its pair of
            // corners there.
            startLeftPoint = new PointF(0.0F, 0.0F);
            startRightPoint = new PointF(0.0F, 0.0F);
            endLeftPoint = new PointF(0.0F, 0.0F);
            endRightPoint = new PointF(0.0F, 0.0F);

            ProcessStartNodePoints();
            ProcessEndNodePoints();

            SetDrawingOverlap();

            AddPolygon(new[] { startLeftPoint, endLeftPoint, endRightPoint, startRightPoint });
        }

        private void SetDrawingOverlap()
        {
            // Start corners move 0.25 back and end corners 0.25 forward, lengthening the polygon
            // by 0.5 so neighbouring surfaces overlap instead of leaving a seam.
            startLeftPoint.Y -= 0.25f;
            startRightPoint.Y -= 0.25f;

            endLeftPoint.Y += 0.25f;
            endRightPoint.Y += 0.25f;
        }

        private void ProcessStartNodePoints()
        {
            //*******************************
            // Start node section
            //*******************************
            if (startNode.Items.Count == 0)
            {
                // No edges on taxipaths
                return;
            }

            // A single connected path gets a square end: with width 20 the corners are (10, 0) and
            // (-10, 0). Two or more paths use the junction calculation.
            if (startNode.Items.Count == 1)
            {
                // 1st and only edge on start node
                startLeftPoint = new PointF(_widthInMeters / 2F, 0F);
                startRightPoint = new PointF(-_widthInMeters / 2F, 0F);
            }
            else
            {
                ProcessLinkSpecs(CreateLinkSpecList(startNode), true);
            }
        }

        private void ProcessEndNodePoints()
        {
            //*******************************
            // End node section
            //*******************************
            if (endNode.Items.Count == 0)
            {
                // No edges on taxipaths
                return;
            }

            // The end node gets the same square end, at Y = length, when it has one path.
            if (endNode.Items.Count == 1)
            {
                // 1st edge on end taxipath node
                endLeftPoint = new PointF(_widthInMeters / 2F, length);
                endRightPoint = new PointF(-_widthInMeters / 2F, length);
            }
            else
            {
                ProcessLinkSpecs(CreateLinkSpecList(endNode), false);
            }
        }

        private List<SYRITIATaxiLinkSpec> CreateLinkSpecList(SYRITIAShapeBase syritiaTaxiPoint)
        {
            // loop through all taxipaths connected to this node
            // and create a list of taxi link specs...
            var syritiaTaxiLinkSpecs = new List<SYRITIATaxiLinkSpec>();
            // Each item is cast to SYRITIATaxipath, so all of a node's items must be taxipaths.
            // The heading is that path's bearing as seen from this node.
            foreach (var item in syritiaTaxiPoint.Items)
            {
                var syritiaTaxipath = (SYRITIATaxipath)item;
                AirportRecord.TaxiwayPath sceneryObject = (AirportRecord.TaxiwayPath)item.SceneryObject;

                var heading = syritiaTaxipath.Bearing(syritiaTaxiPoint);

                var syritiaTaxiLinkSpec = new SYRITIATaxiLinkSpec(
                    sceneryObject,
                    heading);

                syritiaTaxiLinkSpecs.Add(syritiaTaxiLinkSpec);
            }

            // Sorted by the link spec's own comparison; the neighbour lookup relies on this order.
            syritiaTaxiLinkSpecs.Sort();

            return syritiaTaxiLinkSpecs;
        }

        private void ProcessLinkSpecs(List<SYRITIATaxiLinkSpec> linkSpecList, bool isStartNode)
        {
            // Neighbours are found first, since both edge methods read the fields this step sets.
            SetUpLeftAndRightLinkSpecs(linkSpecList);
            ProcessLeftEdge(isStartNode);
            ProcessRightEdge(isStartNode);
        }

        /// <summary>
        /// Trims the corner on this path's right side against the right neighbour. Headings are
        /// already relative to this path, so the neighbour's heading is the angle between the two.
        /// </summary>
        private void ProcessRightEdge(bool isStartNode)
        {
            //**********************************************
            // Right edge section
            //**********************************************
            var headingDifference = rightLinkSpec.Heading;

            PointF rightIntersection = new PointF(0.0F, 0.0F);

            // The corner comes from where this path's right edge meets the neighbour's left edge;
            // if they do not intersect, the end is square.
            if (Flightsim.Helpers.FSMath.LinesIntersect(thisLinkSpec.RightEdge.Start, thisLinkSpec.RightEdge.End,
                rightLinkSpec.LeftEdge.Start, rightLinkSpec.LeftEdge.End, ref rightIntersection))
            {
                // Angles of 175 or more get a square end. Example: a neighbour at 90 uses the
                // intersection plainly, one at 170 is marked a sharp corner, and one at 178 gets a
                // square end.
                if (headingDifference < 175)
                {
                    var isStraightThru = true;
                    var isSharpCorner = headingDifference > 165;

                    // IsStraightThru is taken from the path's start node when its end node is a
                    // taxi point, and is false otherwise.
                    if (thisLinkSpec.SyritiaPath.EndNode.ShapeType == Enumerations.ShapeType.TaxiPoint)
                    {
                        var thisTaxipoint = (SYRITIATaxiPoint)thisLinkSpec.SyritiaPath.StartNode;
                        isStraightThru = thisTaxipoint.IsStraightThru;
                    }
                    else
                    {
                        isStraightThru = false;
                    }

                    if (isStartNode)
                    {
                        startRightPoint = thisLinkSpec.RightBackPoint(rightIntersection, isStraightThru,
                            isSharpCorner);
                        // For the start node the back point is negated on both axes to fit this
                        // frame; at the end node only length is added to Y.
                        startRightPoint.Y *= -1;
                        startRightPoint.X *= -1;
                    }
                    else
                    {
                        endLeftPoint = thisLinkSpec.RightBackPoint(rightIntersection, isStraightThru, isSharpCorner);
                        endLeftPoint.Y = length + endLeftPoint.Y;
                    }
                }
                else
                {
                    if (isStartNode)
                    {
                        startRightPoint = new PointF(-_widthInMeters / 2F, 0F);
                    }
                    else
                    {
                        endLeftPoint = new PointF(_widthInMeters / 2F, length);
                    }
                }
            }
            else
            {
                if (isStartNode)
                {
                    startRightPoint = new PointF(-_widthInMeters / 2F, 0F);
                }
                else
                {
                    endLeftPoint = new PointF(_widthInMeters / 2F, length);
                }
            }
        }

        /// <summary>
        /// This is the left-side counterpart, measuring the angle the other way as 360 minus the
        /// neighbour heading; a left neighbour at 270 gives 90.
        /// </summary>
        private void ProcessLeftEdge(bool isStartNode)
        {
            //**********************************************
            // Left edge section
            //**********************************************
            var headingDifference = 360 - leftLinkSpec.Heading;

            PointF leftIntersection = new PointF(0.0F, 0.0F);

            // Uses the left neighbour's right edge against this path's left edge.
            if (Flightsim.Helpers.FSMath.LinesIntersect(leftLinkSpec.RightEdge.Start, leftLinkSpec.RightEdge.End,
                thisLinkSpec.LeftEdge.Start, thisLinkSpec.LeftEdge.End, ref leftIntersection))
            {
                if (headingDifference < 175)
                {
                    var isStraightThru = true;
                    var isSharpCorner = headingDifference > 165;

                    if (thisLinkSpec.SyritiaPath.EndNode.ShapeType == Enumerations.ShapeType.TaxiPoint)
                    {
                        var thisTaxipoint = (SYRITIATaxiPoint)thisLinkSpec.SyritiaPath.StartNode;
                        isStraightThru = thisTaxipoint.IsStraightThru;
                    }
                    else
                    {
                        isStraightThru = false;
                    }

                    if (isStartNode)
                    {
                        startLeftPoint = thisLinkSpec.LeftBackPoint(leftIntersection, isStraightThru, isSharpCorner);
                        startLeftPoint.X *= -1;
                        startLeftPoint.Y *= -1;
                    }
                    else
                    {
                        endRightPoint = thisLinkSpec.LeftBackPoint(leftIntersection, isStraightThru, isSharpCorner);
                        endRightPoint.Y = length + endRightPoint.Y;
                    }
                }
                else
                {
                    if (isStartNode)
                    {
                        startLeftPoint = new PointF(_widthInMeters / 2F, 0F);
                    }
                    else
                    {
                        endRightPoint = new PointF(-_widthInMeters / 2F, length);
                    }
                }
            }
            else
            {
                if (isStartNode)
                {
                    startLeftPoint = new PointF(_widthInMeters / 2F, 0F);
                }
                else
                {
                    endRightPoint = new PointF(-_widthInMeters / 2F, length);
                }
            }
        }

        /// <summary>
        /// Locates this path in the sorted link specs, rebases every heading on it and picks the
        /// neighbours on either side of it in the list.
        /// </summary>
        private void SetUpLeftAndRightLinkSpecs(List<SYRITIATaxiLinkSpec> linkSpecList)
        {
            // find where this taxipath is in the list
            var linkSpecCount = linkSpecList.Count - 1;
            var thisIndex = -1;
            foreach (var syritiaTaxiLinkSpec in linkSpecList)
            {
                thisIndex++;

                if (syritiaTaxiLinkSpec.Path == taxipath)
                {
                    break;
                }
            }

            leftLinkSpec = new SYRITIATaxiLinkSpec();
            rightLinkSpec = new SYRITIATaxiLinkSpec();
            thisLinkSpec = linkSpecList[thisIndex];
            var thisHeading = thisLinkSpec.Heading;

            // Headings become relative to this path, which becomes 0. With sorted headings 30, 120
            // and 250 and this path at 30, they become 0, 90 and 220. List order is kept from the
            // sort.
            for (var index = 0; index < linkSpecList.Count; index++)
            {
                linkSpecList[index].Heading = Flightsim.Helpers.FSMath.BoxBearing(linkSpecList[index].Heading - thisHeading);
            }

            // Neighbours wrap around: with three specs, index 0 takes left from index 2 and right
            // from index 1. With two specs, both neighbours are the same path.
            if (thisIndex == 0)
            {
                leftLinkSpec = linkSpecList[linkSpecCount];
                rightLinkSpec = linkSpecList[1];
            }
            else if (thisIndex == linkSpecCount)
            {
                leftLinkSpec = linkSpecList[linkSpecCount - 1];
                rightLinkSpec = linkSpecList[0];
            }
            else
            {
                leftLinkSpec = linkSpecList[thisIndex - 1];
                rightLinkSpec = linkSpecList[thisIndex + 1];
            }
        }

        private void DrawMarkings(double pLength)
        {
            // A new container is made on each draw and added as a child when it is not already
            // present.
            markings = new PPath();
            if (!AllNodes.Contains(markings))
            {
                AddChild(markings);
            }

            // Grass paths keep an empty container and get no lines.
            if (taxipath.PathType == Flightsim.Enumerations.TaxiPathType.GRASS)
            {
                return;
            }

            // This is the half width in meters, placing the left line at +horiz and the right line
            // at -horiz.
            float horiz = (float) taxipath.Width/2;

            if (Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Feet)
            {
                horiz /= 3.28084f;
            }

            // Each edge line runs between its own corners' Y values, so it follows the trimmed and
            // overlapped ends.
            var leftMarkings = PPath.CreateLine(horiz,
                startLeftPoint.Y,
                horiz,
                endLeftPoint.Y);
            leftMarkings.Brush = null;
            leftMarkings.Pen = U.EdgeMarkingPen(taxipath.PathType, taxipath.LeftEdge);

            var rightMarkings = PPath.CreateLine(-horiz,
                startRightPoint.Y,
                -horiz,
                endRightPoint.Y);
            rightMarkings.Pen = U.EdgeMarkingPen(taxipath.PathType, taxipath.RightEdge);
            rightMarkings.Brush = null;

            // The centre line runs between the midpoints of the start and end corner pairs; these
            // Y values are also kept for the centre lights.
            _startCenterPoint.Y = (startLeftPoint.Y + startRightPoint.Y)/2;
            _endCenterPoint.Y = (endLeftPoint.Y + endRightPoint.Y)/2;

            var centerMarkings = PPath.CreateLine(0,
                _startCenterPoint.Y,
                0,
                _endCenterPoint.Y);
            centerMarkings.Pen = DrawingHelper.TaxiCenterMarkingsPen;
            centerMarkings.Brush = null;

            if (taxipath.PathType != Flightsim.Enumerations.TaxiPathType.GRASS)
            {
                markings.AddChild(leftMarkings);
                markings.AddChild(rightMarkings);

                if (taxipath.CenterLine)
                {
                    markings.AddChild(centerMarkings);
                }
            }

            ChildrenPickable = false;
            markings.Visible = !G.Night;
        }

        /// <summary>
        /// Builds lights along both edges and the centre, using the same corner Y values as the
        /// markings. The container is visible only at night.
        /// </summary>
        private void DrawLights(double pLength)
        {
            lights = new PPath();
            if (!AllNodes.Contains(lights))
            {
                AddChild(lights);
            }

            if (taxipath.PathType == Flightsim.Enumerations.TaxiPathType.GRASS)
            {
                return;
            }

            var horiz = (float) taxipath.Width/2;

            if (Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Feet)
            {
                horiz /= 3.28084f;
            }

            if (taxipath.PathType != Flightsim.Enumerations.TaxiPathType.GRASS)
            {
                var offsetToFirstLight = 0f;
                var lightLength = 0f;

                // Each run starts at its start corner's Y and spans to the matching end corner.
                offsetToFirstLight = startLeftPoint.Y;
                lightLength = endLeftPoint.Y - startLeftPoint.Y;

                if (taxipath.LeftEdgeLighted)
                {
                    // Edge lights are blue, lightened by G.NightDarkenFactor, and centre lights
                    // are green.
                    leftLights = CreateLightSet(
                        offsetToFirstLight,
                        lightLength,
                        horiz,
                        ControlPaint.Light(Color.Blue, G.NightDarkenFactor),
                        false);

                    lights.AddChild(leftLights);
                }

                offsetToFirstLight = startRightPoint.Y;
                lightLength = endRightPoint.Y - startRightPoint.Y;

                if (taxipath.RightEdgeLighted)
                {
                    rightLights = CreateLightSet(
                        offsetToFirstLight,
                        lightLength,
                        -horiz,
                        ControlPaint.Light(Color.Blue, G.NightDarkenFactor),
                        false);
                    lights.AddChild(rightLights);
                }

                offsetToFirstLight = _startCenterPoint.Y;
                lightLength = _endCenterPoint.Y - _startCenterPoint.Y;


                if (taxipath.CenterLineLighted)
                {
                    centerLights = CreateLightSet(
                        offsetToFirstLight,
                        lightLength,
                        0f,
                        ControlPaint.Light(Color.Green, G.NightDarkenFactor),
                        true);

                    lights.AddChild(centerLights);
                }
            }

            ChildrenPickable = false;
            lights.Visible = G.Night;
        }

        /// <summary>
        /// Spreads lights evenly over a run. The count is the run length divided by the spacing,
        /// rounded down, and the spacing is then stretched so the lights fill the run.
        /// </summary>
        private PPath CreateLightSet(float offsetToFirstLight,
           float lightLength,
           float offset,
           Color color,
           bool pCenterLights)
        {
            PPath lightSet = new PPath();
            var lightSpacing = pCenterLights ? 15f : 25f;

            int lightCount =
                (int) Math.Floor((double) (lightLength/lightSpacing));

            // Runs that fit fewer than two lights get none: a 40-long edge run gives floor(1.6) =
            // 1, so the set stays empty.
            if (lightCount < 2)
                return lightSet;

            // Example: an edge run of 110 gives 4 lights, the spacing becomes 27.5, and the lights
            // sit at 0, 27.5, 55 and 82.5 from the start offset.
            lightSpacing = lightLength / lightCount;
            var lightSize = pCenterLights ? .25f : .5f;

            var currentOffset = offsetToFirstLight;

            for (var index = 0; index < lightCount; index++)
            {
                var light = new SYRITIAGroundLight(color, lightSize);

                light.OffsetBy(
                    offset, currentOffset);

                lightSet.AddChild(light);

                currentOffset += lightSpacing;
            }

            // When the end node joins only this path, one more light is placed at the run's far
            // end, at 110 in the example above.
            if (endNode.Items.Count == 1)
            {
                var light = new SYRITIAGroundLight(color, lightSize);

                light.OffsetBy(
                    offset,
                    currentOffset);

                lightSet.AddChild(light);
            }

            return lightSet;
        }

        public override void SetColors()
        {
            Color brushColor;

            // Taxi, TATITAXI and grass paths get a transparent fill; other types are filled with
            // the colour of the record's surface.
            if (taxipath.PathType == Flightsim.Enumerations.TaxiPathType.Taxi ||
                taxipath.PathType == Flightsim.Enumerations.TaxiPathType.TATITAXI ||
                taxipath.PathType == Flightsim.Enumerations.TaxiPathType.GRASS)
            {
                brushColor = Color.Transparent;
            }
            else
            {
                brushColor = SYRITIAShapeHelper.SurfaceColor(taxipath.Surface);
            }

            SetBrush(brushColor, G.Night, G.NightDarkenFactor);

            // With no pen, the polygon has no outline.
            Pen = null;

            // Visibility follows G.Night here too, so calling this alone after the night flag
            // changes swaps markings for lights.
            markings.Visible = !G.Night;
            lights.Visible = G.Night;
        }
    }
}
