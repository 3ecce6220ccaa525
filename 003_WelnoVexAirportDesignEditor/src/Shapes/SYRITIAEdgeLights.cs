/*
 * Puts an EdgeLights scenery object on the airport view as a polyline, with one vertex shape per
 * item and one edge shape between each pair of neighbouring items, and keeps view and scenery data
 * in step during edits. LoadVertexList rebuilds the vertex and edge shapes from the scenery items;
 * insert, delete, undo and redo call it after the items change. Do, Undo and Redo pass the action
 * to every edge and vertex without cascading, then to the scenery object, and keep snapshots of
 * the mouse position and edge counter on the undo and redo stacks. Drawing turns each item's
 * coordinates into view offsets and joins them with lines, coloured by day or by the parent light
 * collection at night.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Forms;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Interfaces;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Types;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Nodes;
using System.Drawing.Drawing2D;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// Our EdgeLights shape 
    /// </summary>
    [Serializable]
    public class SYRITIAEdgeLights : SYRITIAShapeBase, IVertexBasedShape
    {

        #region Constructors

        /// <summary>
        /// Place holder constructor
        /// </summary>
        public SYRITIAEdgeLights()
        {
        }

        /// <summary>
        /// Initialize the shape with specific vertex data set from the SceneryObject argument.
        /// </summary>
        /// <param name="pEdgeLights">A vertex object to exhibit defaults for this shape.</param>
        public SYRITIAEdgeLights(EdgeLights pEdgeLights)
        {
            // The scenery object's Tag points back to this shape. edgeLights must be set before
            // initialize, because LoadVertexList reads its items.
            sceneryObject = pEdgeLights;
            edgeLights = pEdgeLights;
            displayName = pEdgeLights.Name;
            pEdgeLights.Tag = this;
            initialize();
        }

        #endregion

        #region Internal Methods

        // Initialize this shape
        private void initialize()
        {
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.EdgeLights;
            // Builds the vertex and edge shapes at once; with fewer than two items none are made.
            LoadVertexList();
            G.Layers.AssignLayer(this);
        }

        public override void Do(bool cascade)
        {
            // Child shapes get cascade false so each acts only on itself; the scenery object as a
            // whole is handled once by edgeLights.Do(true).
            foreach (SYRITIAEdge edge in edgeList)
            {
                edge.Do(false);
            }

            foreach (SYRITIAVertex vertex in vertexList)
            {
                vertex.Do(false);
            }


            edgeLights.Do(true);
            // The snapshot of the state after the action goes onto the undo stack, and the redo
            // history is dropped because it no longer follows from this state.
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();


        }

        public override void Undo(bool cascade)
        {
            // With nothing to undo, neither the children nor the scenery object are touched.
            if (undoStack.Count <= 0)
                return;
            foreach (SYRITIAEdge edge in edgeList)
            {
                edge.Undo(false);
            }

            foreach (SYRITIAVertex vertex in vertexList)
            {
                vertex.Undo(false);
            }
            edgeLights.Undo(true);
            // The present values are saved for Redo before the popped snapshot replaces them.
            // Every entry on the stacks must be a SYRITIAEdgeLights, or the cast throws.
            SaveState();
            redoStack.Push(currentState);
            {
                currentState = (SYRITIAEdgeLights)undoStack.Pop();
                RestoreState();
                // Shapes are rebuilt from the scenery items, which the undo call on edgeLights has
                // just changed.
                LoadVertexList();
            }
        }


        public override void Redo(bool cascade)
        {
            if (redoStack.Count <= 0)
                return;
            foreach (SYRITIAEdge edge in edgeList)
            {
                edge.Redo(false);
            }

            foreach (SYRITIAVertex vertex in vertexList)
            {
                vertex.Redo(false);
            }
            edgeLights.Redo(true);
            // Mirror of Undo: the present values go on the undo stack, the redo snapshot is
            // restored, and the shapes are rebuilt from the redone items.
            SaveState();
            undoStack.Push(currentState);
            {
                currentState = (SYRITIAEdgeLights)redoStack.Pop();
                RestoreState();
                LoadVertexList();
            }
        }

        public override void SaveState()
        {
            // A snapshot is a bare instance made with the parameterless constructor, so it has no
            // edge lights, vertices or edges; only the mouse coordinates and the edge counter are
            // copied into it.
            currentState = new SYRITIAEdgeLights();
            currentState.mouseLatitude.Decimal = mouseLatitude.Decimal;

            currentState.mouseLongitude.Decimal = mouseLongitude.Decimal;
            currentState.nextEdgeIndex = nextEdgeIndex;


        }

        public override void RestoreState()
        {
            // Copies back the same three values SaveState stored; the lists are not part of a
            // snapshot.
            mouseLatitude.Decimal = currentState.mouseLatitude.Decimal;
            mouseLongitude.Decimal = currentState.mouseLongitude.Decimal;
            nextEdgeIndex = currentState.nextEdgeIndex;
        }


        /// <summary>
        /// Loads the contained vertices whenever the collection changes.
        /// </summary>
        public void LoadVertexList()
        {
            // Old shapes leave their layers before the lists are cleared, so a rebuild leaves no
            // stale vertex or edge drawn.
            foreach (var vertex in vertexList)
            {
                G.Layers.RemoveShapeFromLayer(vertex);
            }
            vertexList.Clear();
            foreach (var edge in edgeList)
            {
                G.Layers.RemoveShapeFromLayer(edge);
            }
            edgeList.Clear();
            nextEdgeIndex = 0;
            int count = edgeLights.Items.Count;

            // A single item or none cannot form an edge, so the lists stay empty.
            if (count < 2)
                return;
            

            for (int def = 0; def < count; def++)
            {
               
                // Every item must be a Vertex. Each one is renumbered to its place in the list, on
                // both the scenery vertex and the shape.
                var vertex1 = new SYRITIAVertex((Vertex)edgeLights.Items[def]);
                var myVertex = (Vertex) vertex1.SceneryObject;
                
                myVertex.Index = def;
                
                vertex1.Index = def;
                vertex1.Draw(DrawType.Hidden);
                vertexList.Add(vertex1);
                vertex1.Parent = this;
                // For three items the loop makes vertices 0, 1 and 2 and edges 0 (vertex 0 to 1)
                // and 1 (vertex 1 to 2); vertex 1 then lists both edges in its Items.
                if (def <= 0)
                    continue;
                var edge1 = new SYRITIAEdge(vertexList[def - 1], VertexList[def], this) {Parent = this, Index = nextEdgeIndex};
                nextEdgeIndex++;
                edgeList.Add(edge1);
                vertexList[def - 1].Items.Add(edge1);
                vertexList[def].Items.Add(edge1);
            }
            // Vertices are added to their layers only after every one is built.
            foreach (var vertex in vertexList)
            {
                vertex.Layer.AddChild(vertex);
            }
        }

        /// <summary>
        /// Inserts a point, by adding it to the vertices collection, relative to the current <see cref="PInputEventArgs"/> coordinates.  
        /// </summary>
        /// <param name="e">The <see cref="PInputEventArgs"/> that contains the coordinates.</param>
        public void InsertVertex(SYRITIAEdge edge, PInputEventArgs e)
        {
            // The new item goes in at the edge's EndIndex, so it lands between the edge's two
            // ends; its position comes from the edge's computation on the mouse coordinates.
            var vertex = (Vertex)edgeLights.InsertItem("Vertex", edge.EndIndex);
            vertex.Position = edge.InLineInsertedVertex(U.GetCurrentMouseCoordinates(e));
            // Rebuilding renumbers all vertices and edges to take in the new item.
            LoadVertexList();
            Draw(DrawType.Selected);
        }

        /// <summary>
        /// Deletes a vertex and the adjoining edge.
        /// </summary>
        /// <param name="syritiaVertex">The shape of the vertex to delete.</param>
        public SYRITIAShapeBase DeleteVertex(SYRITIAVertex syritiaVertex)
        {
            // Two vertices is the least this shape can have. Deleting either one removes the whole
            // edge lights from its parent scenery, this shape from its layer and all child shapes;
            // null tells the caller the shape is gone.
            if (vertexList.Count == 2)
            {
                edgeLights.Parent.RemoveItem(edgeLights);
                Layer.RemoveChild(this);
                foreach (var vertex in vertexList)
                {
                    G.Layers.RemoveShapeFromLayer(vertex);
                }
                vertexList.Clear(); 
                foreach (var edge in edgeList)
                {
                    G.Layers.RemoveShapeFromLayer(edge);
                }
                edgeList.Clear();
                return null;
            }
            // Otherwise only the chosen vertex leaves the scenery items and its layer, and the
            // rest are rebuilt and renumbered.
            var vertex1 = (Vertex) syritiaVertex.SceneryObject;
            edgeLights.RemoveItem(vertex1);
            G.Layers.RemoveShapeFromLayer(syritiaVertex);
            vertexList.Remove(syritiaVertex);
            LoadVertexList();
            Draw(DrawType.Selected);
            return this;
        }


        /// <summary>
        /// Draws this shape with a specified drawing option.
        /// Draws all vertices and edges.
        /// </summary>
        /// <param name="drawType">A <see cref="DrawType"/> indicating the current drawing context for this shape.</param>
        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            // The polyline is drawn directly in view offsets, so this shape's own offset is
            // zeroed.
            OffsetX = 0;
            OffsetY = 0;
            // Child shapes are reset and emptied before doDrawing draws them again.
            foreach (SYRITIAVertex vertex in vertexList)
            {
                vertex.Reset();
                vertex.RemoveAllChildren();
            }

            foreach (SYRITIAEdge edge in edgeList)
            {
                edge.Reset();
                edge.RemoveAllChildren();
            }
            drawn = true;
            doDrawing(drawType);
        }

        public override void StartDrag(PInputEventArgs ie)
        {
            // Only the pointer position at drag start is recorded here.
            startDragPosition = ie.Position;
        }

        public override void StartDrag()
        {
            foreach (var node in edgeLights.Items)
            {
                // Each scenery item's Tag must hold its SYRITIAVertex, which the SYRITIAVertex constructor
                // sets.
                var vertex = (SYRITIAVertex) node.Tag;
                vertex.StartDrag();
            }
        }

        public override void EndDrag(SizeF s)
        {
            // The drag distance is applied to each vertex shape, reached through its item's Tag,
            // and then each vertex ends its own drag.
            foreach (var node in edgeLights.Items)
            {
                var vertex = (SYRITIAVertex) node.Tag;
                vertex.OffsetBy(s.Width, s.Height);
                vertex.EndDrag();
            }
        }

        public void Rotate(double heading)
        {
            // Centroid is called before the loop, which reads SceneryObject.Position as the pivot.
            // Each item moves to the point TerminalCoordinatesByBearingOffset gives for that
            // pivot, its old position and the heading. Nothing is redrawn here.
            SceneryObject.Centroid();

            foreach (var node in SceneryObject.Items)
            {
                FSPoint newPosition = FSCoordMath.TerminalCoordinatesByBearingOffset(SceneryObject.Position, node.Position, heading, FSEnvironment.CoordMathMethod);
                node.Position.Latitude.Decimal = newPosition.Latitude.Decimal;
                node.Position.Longitude.Decimal = newPosition.Longitude.Decimal;
            }

        }
        
        
        /// <summary>
        /// Carries out this edgeLights's drawing operations that are performed for all drawing options.
        /// </summary>
        /// <param name="drawType">The type of drawing operation being performed.</param>
        private void doDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    
                    // The point buffer is reused, so it is cleared first. n items give n-1
                    // segments, and a single item gives none.
                    points.Clear();
                    SetColors();
                    foreach (var vertex in edgeLights.Items)
                    {
                        points.Add(CoordinateTransforms.CoordinatesToOffsetXY(vertex, FSEnvironment.CoordMathMethod));
                    }
                    int ptsCount = points.Count;


                    // do the edges here
                    for (int x = 0; x < ptsCount - 1; x++)
                    {
                        AddLine(points[x].X, points[x].Y, points[x + 1].X, points[x + 1].Y);
                    }
// draw the vertices
                    foreach (SYRITIAVertex vertex in vertexList)
                    {
                        // In normal view vertices and edges are drawn hidden, so only the polyline
                        // stays visible.
                        vertex.Draw(DrawType.Hidden);

                    }
                    
                    foreach (SYRITIAEdge edge in edgeList)
                    {
                        edge.Draw(DrawType.Hidden);

                    }
                    break;
                    
                case DrawType.Selected:
                    points.Clear();
                    // The selected view draws the polyline in light gray.
                    Pen = new Pen(Brushes.LightGray, 1);
                    
                    foreach (Vertex vertex in edgeLights.Items)
                    {
                        points.Add(CoordinateTransforms.CoordinatesToOffsetXY(vertex, FSEnvironment.CoordMathMethod));
                    }
                    int y = points.Count;
                    for (int x = 0; x < y - 1; x++)
                        AddLine(points[x].X, points[x].Y, points[x + 1].X, points[x + 1].Y);
                    foreach (SYRITIAVertex vertex in vertexList)
                    {
                        // Vertices flagged as selected use the selected style and the rest the
                        // normal one. Edges draw as normal while the edge lights are unlocked and
                        // in the selected style otherwise.
                        vertex.Draw(vertex.IsSelected ? DrawType.Selected : DrawType.Normal);
                    }

                    foreach (SYRITIAEdge edge in edgeList)
                    {
                        edge.Draw(edgeLights.LockStatus == Flightsim.Enumerations.LockStatus.Unlocked ? DrawType.Normal : DrawType.Selected);

                    }
                    break;
            }
        }

        public override void SetColors()
        {
            // The parent of the scenery object must be an ApronEdgeLightCollection; its colour and
            // separation set the night pen.
            lights = (ApronEdgeLightCollection)sceneryObject.Parent;
            if(G.Night)
            {
                Pen = new Pen(ControlPaint.Light(lights.LightsColor, G.NightDarkenFactor), 1);
                // GDI+ custom dash lengths are multiples of the pen width. At width 1 this draws a
                // dash of 1 and then a gap equal to the light separation; a separation of 20 gives
                // 1 on and 20 off.
                var dashValues = new float[2] { 1, lights.Separation };
                Pen.DashStyle = DashStyle.Custom;
                Pen.DashPattern = dashValues;
            }
            else
            {
                // By day the line is plain solid blue.
                Pen = new Pen(Brushes.Blue, 1);
            }
        }
        #endregion

        #region Properties

        /// <summary>
        /// The collection of <see cref="SYRITIAEdge">Edges</see> that make up this shape
        /// </summary>
        public List<SYRITIAEdge> EdgeList
        {
            get => edgeList;
            set => edgeList = value;
        }

        /// <summary>
        /// The collection of <see cref="SYRITIAVertex">SYRITIAVertices</see> that make up this shape
        /// </summary>
        public List<SYRITIAVertex> VertexList
        {
            get => vertexList;
            set => vertexList = value;
        }

        #endregion


        #region Private Fields

        /// <summary>
        /// <see cref="EdgeLights"/> object associated wtih shape
        /// </summary>
        private readonly EdgeLights edgeLights; 
        private ApronEdgeLightCollection lights;
        /// <summary>
        /// Latitude of mouse
        /// </summary>
        private readonly FSLatitude mouseLatitude = new FSLatitude(); 
        /// <summary>
        /// longitude of mouse
        /// </summary>
        private readonly FSLongitude mouseLongitude = new FSLongitude();
        /// <summary>
        /// Collection of Edges 
        /// </summary>
        private List<SYRITIAEdge> edgeList = new List<SYRITIAEdge>();
        /// <summary>
        /// Collection of Vertices
        /// </summary>
        private List<SYRITIAVertex> vertexList = new List<SYRITIAVertex>();

        /// <summary>
        /// Counts the edges made in LoadVertexList and gives each new edge its Index; SaveState and
        /// RestoreState carry it.
        /// </summary>
        private int nextEdgeIndex = 0;

        /// <summary>
        /// Latest snapshot built by SaveState or popped from a stack.
        /// </summary>
        private SYRITIAEdgeLights currentState;

        private readonly List<PointF> points = new List<PointF>();

        #endregion
    }
}
