/*
 * Shows a ShapePoly scenery polygon as a filled, editable area with one child shape per vertex and
 * one per edge. LoadVertexList rebuilds those children from shapePoly.Items in order, joining
 * neighbours and closing the ring with an edge from the last vertex back to the first.
 * InsertVertex and DeleteVertex change shapePoly first and then rebuild. Do, Undo and Redo cascade
 * to every edge and vertex before the scenery object and the state stacks. Draw clears the
 * children and refills the polygon in a colour picked by TypeCodeName. Hovering over an unselected
 * shape adds a temporary outline, and drags are passed on to each vertex shape.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using AMS.Profile;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Interfaces;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using WelnoVex.General;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes {
    [Serializable]
    public class SYRITIAShapePoly : SYRITIAShapeBase, IVertexBasedShape {
        private readonly FSLatitude mouseLatitude = new FSLatitude();
        private readonly FSLongitude mouseLongitude = new FSLongitude();
        /// <summary>
        /// Rebuilt by LoadVertexList; edge k joins vertex k to vertex k+1, and the final edge joins
        /// the last vertex back to vertex 0.
        /// </summary>
        private List<SYRITIAEdge> edgeList = new List<SYRITIAEdge>();
        private List<PointF> points = new List<PointF>();
        /// <summary>
        /// vertexList[i] wraps shapePoly.Items[i], and its Index equals i after every rebuild.
        /// </summary>
        private List<SYRITIAVertex> vertexList = new List<SYRITIAVertex>();
        private readonly ShapePoly shapePoly;
        /// <summary>
        /// Counter for edge Index values; it is reset to 0 on each rebuild and ends equal to the
        /// vertex count.
        /// </summary>
        private int nextEdgeIndex;
        private SYRITIAShapePoly currentState;
        private DrawType currentDrawType;
        private DrawType lastDrawType;
        /// <summary>
        /// Hover outline created in OnMouseEnter; it is removed on mouse leave or when the shape is
        /// drawn Selected.
        /// </summary>
        private SYRITIAApronEdge apronEdge;
        /// <summary>
        /// Recorded by Draw so OnMouseLeave does not redraw a hidden shape as Normal.
        /// </summary>
        private bool hidden;

        public SYRITIAShapePoly() {
        } //default constructor

        public SYRITIAShapePoly(ShapePoly pShapePoly) {
            sceneryObject = pShapePoly;
            shapePoly = pShapePoly;
            displayName = shapePoly.Name;
            shapePoly.Tag = this;
            initialize();
        } //end constructor

        #region Properties

        public List<SYRITIAEdge> EdgeList {
            get { return edgeList; }
            set { edgeList = value; }
        }

        public List<SYRITIAVertex> VertexList {
            get { return vertexList; }
            set { vertexList = value; }
        }

        #endregion #Properties

        private void initialize() {
            // Replaces "Not Set" placeholders and an empty type code with defaults, so GetColor
            // and SetColors find a known code.
            if (shapePoly.Type == "Not Set") {
                shapePoly.Type = "Airport Background";
            } //Default shape poly type
            if (shapePoly.TagName == "Not Set") {
                shapePoly.TagName = "Exclude AutoGen";
            } //Default shape poly tag name
            if (string.IsNullOrEmpty(shapePoly.TypeCodeName)) {
                shapePoly.TypeCodeName = "airportBounds";
            } //type code name
            // A transparency of 0 counts as unset and is replaced by the alpha of the configured
            // colour for the type.
            if (shapePoly.Transparency == 0) {
                shapePoly.Transparency = GetTransparency();
            }
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.ShapePoly;
            // Runs after the defaults so the children are built from the final item list.
            LoadVertexList();
            AirportDesignEditor.Helpers.G.Layers.AssignLayer(this);
        }

        #region SYRITIAShapeBase methods

        /// <summary>
        /// Edges and vertices get false and the scenery object gets true; the cascade flag then
        /// stops at the children.
        /// </summary>
        public override void Do(bool cascade) {
            foreach (SYRITIAEdge edge in edgeList) {
                edge.Do(false);
            }
            foreach (SYRITIAVertex vertex in vertexList) {
                vertex.Do(false); //do the vertexes
            }
            shapePoly.Do(true); //do the scenery object
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        public override void Undo(bool cascade) {
            // The children are undone before the rebuild, and LoadVertexList then recreates them,
            // because the undone scenery object may hold a different set of items.
            if (undoStack.Count > 0) {
                foreach (SYRITIAEdge edge in edgeList) {
                    edge.Undo(false);
                }
                foreach (SYRITIAVertex vertex in vertexList) {
                    vertex.Undo(false); //undo the vertexes
                }
                shapePoly.Undo(true); //undo the scenery object
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIAShapePoly) undoStack.Pop();
                RestoreState();
                LoadVertexList();
            }
        }

        public override void Redo(bool cascade) {
            if (redoStack.Count > 0) {
                foreach (SYRITIAEdge edge in edgeList) {
                    edge.Redo(false);
                }
                foreach (SYRITIAVertex vertex in vertexList) {
                    vertex.Redo(false); //redo the vertexes
                }
                shapePoly.Redo(true); //redo the scenery object
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIAShapePoly) redoStack.Pop();
                RestoreState();
                LoadVertexList();
            }
        }

        public override void SaveState() {
        }

        public override void RestoreState() {
        }

        public override string Name() {
            string returnValue;
            // Example for FS9: altitude 10 yields "Flatten: 10 " followed by the unit text; other
            // targets show the Pascal-cased type and the tag name.
            if (FSEnvironment.TargetVersion == FSVersion.FS9) {
                returnValue = "Flatten: " + shapePoly.Altitude + " " + DefinedUnits.Altitude;
            } else {
                returnValue = string.Format("Shape Poly\r\nType: {0}\r\nTag Name: {1}", FSFormat.PascalCase(shapePoly.Type),
                                            shapePoly.TagName);
            }
            // A non-empty comment is added as a further line.
            if (shapePoly.Comment != string.Empty) {
                returnValue = returnValue + "\r\n" + shapePoly.Comment;
            }
            return returnValue;
        }

        public override string ShortName() {
            return FSEnvironment.TargetVersion == FSVersion.FS9 ? "Flatten" : "Shape Poly";
        }

        public override void OnMouseEnter(PInputEventArgs e) {
            try {
                // The setting is read with true as its fallback; if G.Settings is null the check
                // is skipped and the outline is shown.
                if (G.Settings != null) {
                    if (!G.Settings.GetValue("GENERAL", "ShowAreaOutlines", true))
                        return;
                }
                // A selected shape already shows its edges, so no hover outline is made.
                if (selected)
                    return;
                Color color = G.ColorSettings.GetColor(GetColor());
                apronEdge = new SYRITIAApronEdge(this, color);
                apronEdge.Draw(DrawType.Normal);
                base.OnMouseEnter(e);
            }
            catch {
            }
        }

        public override void OnMouseLeave(PInputEventArgs e) {
            try {
                // A selected shape keeps its current drawing when the mouse leaves.
                if (selected)
                    return;
                G.Layers.RemoveShapeFromLayer(apronEdge);
                apronEdge = null;
                if (!hidden) {
                    Draw(DrawType.Normal);
                }
                base.OnMouseLeave(e);
            }
            catch {
            }
        }

        /// <summary>
        /// The old child shapes are taken off their layers before the lists are cleared, so none
        /// are left on the canvas.
        /// </summary>
        public void LoadVertexList() {
            //remove old vertexes from lists and layers
            foreach (SYRITIAVertex vertex in vertexList) {
                G.Layers.RemoveShapeFromLayer(vertex);
            }
            vertexList.Clear();
            //Now do the same for edges
            foreach (SYRITIAEdge edge in edgeList) {
                G.Layers.RemoveShapeFromLayer(edge);
            }
            edgeList.Clear();
            nextEdgeIndex = 0; //reset next edge index back to 0
            //Load all new vertexes
            int vertexCount = shapePoly.Items.Count;
            // With fewer than 3 items both lists stay empty and nextEdgeIndex stays 0.
            if (vertexCount < 3) {
                return; //we aren't able to do anything without at the least 3 vertexes
            }
            for (int i = 0; i < vertexCount; i++) {
                var vertex = new SYRITIAVertex((Vertex) shapePoly.Items[i]) {Index = i};
                Vertex realVertex = (Vertex) vertex.SceneryObject;
                // Keeps the scenery vertex Index in step with its list position.
                realVertex.Index = i;
                vertex.Draw(DrawType.Hidden);
                vertexList.Add(vertex);
                vertex.Parent = this;
                // Example with 4 vertices: this loop makes edges 0-1, 1-2 and 2-3 with indices 0
                // to 2, and the closing edge 3-0 then gets index 3, so each vertex ends with two
                // edges in its Items.
                if (i > 0) {
                    //don't do this on the first iteration
                    var edge = new SYRITIAEdge(vertexList[i - 1], VertexList[i], this) {Parent = this, Index = nextEdgeIndex};
                    nextEdgeIndex++;
                    edgeList.Add(edge);
                    vertexList[i - 1].Items.Add(edge);
                    vertexList[i].Items.Add(edge);
                }
            }
            if (vertexCount > 1) {
                //make the final edge and add it to our list as well
                var edge = new SYRITIAEdge(vertexList[vertexCount - 1], vertexList[0], this) {Parent = this, Index = nextEdgeIndex};
                nextEdgeIndex++;
                edgeList.Add(edge);
                vertexList[vertexCount - 1].Items.Add(edge);
                vertexList[0].Items.Add(edge);
            }
            // Each vertex is added to its layer only after all edges exist.
            foreach (SYRITIAVertex vertex in vertexList) {
                vertex.Layer.AddChild(vertex);
            }
        }

        public void InsertVertex(SYRITIAEdge edge, PInputEventArgs e) {
            // Inserting at the edge's EndIndex puts the new vertex between the edge's two ends;
            // its position comes from the mouse point via InLineInsertedVertex.
            var vertex = (Vertex) shapePoly.InsertItem("Vertex", edge.EndIndex);
            vertex.Position = edge.InLineInsertedVertex(U.GetCurrentMouseCoordinates(e));
            // The new vertex takes the polygon's lock status, and the rebuild gives it edges and a
            // fresh index.
            vertex.LockStatus = shapePoly.LockStatus;
            LoadVertexList();
            Draw(DrawType.Selected);
        }

        /// <summary>
        /// Deletes a vertex by removing its child objects (edges) and their parents (vertexes)
        /// </summary>
        /// <param name="syritiaVertex">vertex to delete</param>
        /// <returns>shape if shape should be preserved, null if shape was deleted</returns>
        public SYRITIAShapeBase DeleteVertex(SYRITIAVertex syritiaVertex) {
            // At exactly 3 vertices, removing one would leave fewer than LoadVertexList needs, so
            // the whole shape and all its children are removed whichever vertex was passed.
            if (vertexList.Count == 3) {
                shapePoly.Parent.RemoveItem(shapePoly); //Delete the shape from the scenery
                Layer.RemoveChild(this); //Get rid of the shape layer
                //Remove vertexes from layers
                foreach (SYRITIAVertex vertex in vertexList) {
                    G.Layers.RemoveShapeFromLayer(vertex);
                }
                vertexList.Clear();
                //Now do the same for edges
                foreach (SYRITIAEdge edge in edgeList) {
                    G.Layers.RemoveShapeFromLayer(edge);
                }
                edgeList.Clear();
                return null;
            }
            var vertexToDelete = (Vertex) syritiaVertex.SceneryObject;
            // The vertex is removed from the scenery first; the rebuild then renumbers the
            // remaining vertices and recreates every edge.
            shapePoly.RemoveItem(vertexToDelete);
            G.Layers.RemoveShapeFromLayer(syritiaVertex);
            vertexList.Remove(syritiaVertex);
            LoadVertexList();
            Draw(DrawType.Selected);
            return this;
        }

        public override void Draw(DrawType drawType) {
            base.Draw(drawType);
            // Zeroing the offset and stripping each child's drawing before doDrawing keeps redraws
            // from stacking on earlier ones.
            OffsetX = 0;
            OffsetY = 0;
            foreach (SYRITIAVertex child in vertexList) {
                child.Reset();
                child.RemoveAllChildren();
            }
            foreach (SYRITIAEdge child in edgeList) {
                child.Reset();
                child.RemoveAllChildren();
            }
            drawn = true;
            hidden = drawType == DrawType.Hidden;
            doDrawing(drawType);
            selected = drawType == DrawType.Selected;
        }

        public override void StartDrag(PInputEventArgs e) {
            // Only records the press point; moving the vertices happens in the parameterless
            // StartDrag and in EndDrag.
            startDragPosition = e.Position;
        }

        public override void StartDrag() {
            foreach (Vertex vertex in shapePoly.Items) {
                // The cast needs each item's Tag to hold a SYRITIAVertex; any other Tag throws
                // InvalidCastException.
                var child = (SYRITIAVertex) vertex.Tag;
                child.StartDrag();
            }
        }

        public override void EndDrag(SizeF s) {
            foreach (Vertex vertex in shapePoly.Items) {
                var child = (SYRITIAVertex) vertex.Tag;
                // Every vertex is moved by the same drag size before ending its drag, so the
                // polygon moves as one piece.
                child.OffsetBy(s.Width, s.Height);
                child.EndDrag();
            }
        }
        public override void EndDrag() {
            foreach (Vertex vertex in shapePoly.Items) {
                var child = (SYRITIAVertex) vertex.Tag;
                child.EndDrag();
            }
        }

        #endregion #SYRITIAShapeBase methods

        public void Rotate(double heading) {
            FSPoint center = SceneryObject.Centroid();
            // Each item gets the coordinate returned for the polygon's Position, the item's
            // Position and the heading; the result is written into the existing latitude and
            // longitude objects.
            foreach (SceneryBase sceneryBase in SceneryObject.Items) {
                FSPoint newPoint = FSCoordMath.TerminalCoordinatesByBearingOffset(SceneryObject.Position, sceneryBase.Position,
                                                                                  heading,
                                                                                  FSEnvironment.CoordMathMethod);
                sceneryBase.Position.Latitude.Decimal = newPoint.Latitude.Decimal;
                sceneryBase.Position.Longitude.Decimal = newPoint.Longitude.Decimal;
            } //end foreach
        }

        private void doDrawing(DrawType drawType) {
            // The points are built before the mode switch, so this runs for Hidden too.
            PointF[] vertexes = generatePoly();
            switch (drawType) {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    // With fewer than 2 items, Normal returns early and skips Repaint.
                    if (shapePoly.Items.Count < 2) {
                        return; //we aren't going to be able to make an edge, so don't bother
                    }
                    SetColors();
                    AddPolygon(vertexes);
                    foreach (SYRITIAVertex vertex in vertexList) {
                        // In Normal mode the vertex and edge handles are hidden, so only the fill
                        // shows.
                        vertex.Draw(DrawType.Hidden);
                    }
                    foreach (SYRITIAEdge edge in edgeList) {
                        edge.Draw(DrawType.Hidden);
                    }
                    break;
                case DrawType.Selected:
                    // Selecting a hovered shape drops the hover outline, because the edges are now
                    // drawn.
                    if (apronEdge != null) {
                        G.Layers.RemoveShapeFromLayer(apronEdge);
                        apronEdge = null;
                    }
                    SetColors();
                    AddPolygon(vertexes);
                    foreach (SYRITIAVertex vertex in vertexList) {
                        vertex.Draw(vertex.IsSelected ? DrawType.Selected : DrawType.Normal);
                    }
                    foreach (SYRITIAEdge edge in edgeList) {
                        // Unlocked polygons show Normal edges, and any other lock status shows
                        // Locked edges.
                        edge.Draw(shapePoly.LockStatus == LockStatus.Unlocked ? DrawType.Normal : DrawType.Locked);
                    }
                    break;
            }
            Repaint();
        }

        /// <summary>
        /// FS9 always maps to the flatten colour; unknown type codes fall to SURFACE_UNKNOWN.
        /// </summary>
        private SYRITIAColorType GetColor() {
            if (FSEnvironment.TargetVersion == FSVersion.FS9) {
                return SYRITIAColorType.FS9_FLATTEN;
            }
            switch (shapePoly.TypeCodeName) {
                case "exclusion":
                    return SYRITIAColorType.TERRAIN_EXCLUDE;
                case "landclassPoly":
                    return SYRITIAColorType.TERRAIN_LANDCLASS;
                case "airportBounds":
                    return SYRITIAColorType.TERRAIN_AIRPORT_BACKGROUND;
                case "waterPoly":
                    return SYRITIAColorType.TERRAIN_WATER;
            }
            return SYRITIAColorType.SURFACE_UNKNOWN;
        }

        private int GetTransparency() {
            var syriTiaColor = SYRITIAColorType.SURFACE_UNKNOWN;
            if (FSEnvironment.TargetVersion == FSVersion.FS9) {
                syriTiaColor = SYRITIAColorType.FS9_FLATTEN;
            } else {
                switch (shapePoly.TypeCodeName) {
                    case "exclusion":
                        syriTiaColor = SYRITIAColorType.TERRAIN_EXCLUDE;
                        break;
                    case "landclassPoly":
                        syriTiaColor = SYRITIAColorType.TERRAIN_LANDCLASS;
                        break;
                    case "airportBounds":
                        syriTiaColor = SYRITIAColorType.TERRAIN_AIRPORT_BACKGROUND;
                        break;
                    case "waterPoly":
                        syriTiaColor = SYRITIAColorType.TERRAIN_WATER;
                        break;
                }
            }
            // Returns the alpha byte (0 to 255) of the configured colour; this is the default used
            // by initialize.
            return G.ColorSettings.GetColor(syriTiaColor).A;
        }

        public override void SetColors() {
            SYRITIAColorType colorType;
            if (FSEnvironment.TargetVersion == FSVersion.FS9) {
                colorType = SYRITIAColorType.FS9_FLATTEN;
            } else {
                switch (shapePoly.TypeCodeName) {
                    case "exclusion":
                        colorType = SYRITIAColorType.TERRAIN_EXCLUDE;
                        break;
                    case "landclassPoly":
                        colorType = SYRITIAColorType.TERRAIN_LANDCLASS;
                        break;
                    case "airportBounds":
                        colorType = SYRITIAColorType.TERRAIN_AIRPORT_BACKGROUND;
                        break;
                    case "waterPoly":
                        colorType = SYRITIAColorType.TERRAIN_WATER;
                        break;
                    default:
                        colorType = SYRITIAColorType.SURFACE_UNKNOWN;
                        break;
                }
            }
            Color surfaceColor = G.ColorSettings.GetColor(colorType);
            // The fill uses the stored transparency and the night darkening setting; Pen is set to
            // null so the polygon has no outline.
            SetBrush(surfaceColor.UpdateTransparency(shapePoly.Transparency), G.Night, G.NightDarkenFactor);
            Pen = null;
        }

        /// <summary>
        /// One point per item, in item order, converted to canvas offsets so it matches the order
        /// of vertexList.
        /// </summary>
        private PointF[] generatePoly() {
            var returnValue = new PointF[shapePoly.Items.Count];
            int i = 0;
            foreach (Vertex vertex in shapePoly.Items) {
                returnValue[i] = CoordinateTransforms.CoordinatesToOffsetXY(vertex, FSEnvironment.CoordMathMethod);
                i++;
            }
            return returnValue;
        }

        public bool EditTsProperties() {
            // Always reports false, and UpdateTsProperties changes nothing.
            return false;
        }

        public void UpdateTsProperties() {
        }
    } //end class SYRITIAShapePoly
} //end namespace
