/*
 * Draws an AirportRecord.Fence on the map and mirrors its Items as SYRITIAVertex handles, with a
 * SYRITIAEdge joining each consecutive pair. LoadVertexList rebuilds these handles from the record
 * after insert, delete, undo and redo. Do, Undo and Redo call the same step on the child edges and
 * vertices and on the fence record. They also push a small snapshot of the shape, itself a bare
 * SYRITIAFence, onto the undo and redo stacks. Drawing projects each record vertex to XY offsets
 * and joins consecutive points with lines. Dragging reaches each vertex shape through the Tag
 * links on the record's items.
 */
#region Using directives
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Interfaces;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using UMD.HCIL.Piccolo.Event;
#endregion

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// A fence drawn on the map, with one SYRITIAVertex per scenery vertex and one SYRITIAEdge between each
    /// pair of consecutive vertices.
    /// </summary>
    [Serializable]
    public class SYRITIAFence : SYRITIAShapeBase, IVertexBasedShape
    {
        #region Constructors

        public SYRITIAFence()
        {
        }

        /// <summary>
        /// sceneryObject and fence point at the same record. The Tag back-link lets code holding
        /// the record find this shape. initialize must run after fence is set, because
        /// LoadVertexList reads fence.Items.
        /// </summary>
        public SYRITIAFence(AirportRecord.Fence pFence)
        {
            sceneryObject = pFence;
            fence = pFence;
            name = fence.Name;
            fence.Tag = this;
            initialize();
        }

        #endregion

        #region Private members

        /// <summary>
        /// Being readonly and set only in the record constructor, this field is null in snapshots
        /// made by the parameterless constructor. Those snapshots carry only the mouse position and
        /// nextEdgeIndex.
        /// </summary>
        private readonly AirportRecord.Fence fence;
        /// <summary>
        /// Holds a snapshot, not a live shape. SaveState replaces it, and Undo and Redo swap it
        /// with a popped stack entry.
        /// </summary>
        private SYRITIAFence currentState;
        private readonly List<PointF> points = new List<PointF>();
        private readonly FSLatitude mouseLatitude = new FSLatitude();
        private readonly FSLongitude mouseLongitude = new FSLongitude();
        private List<SYRITIAVertex> vertexList = new List<SYRITIAVertex>();
        private List<SYRITIAEdge> edgeList = new List<SYRITIAEdge>();
        /// <summary>
        /// Counts the edges LoadVertexList built, so it ends at Items.Count - 1. For example, 4
        /// vertices give edges indexed 0, 1 and 2, and this ends at 3. With fewer than 2 items it
        /// stays 0.
        /// </summary>
        private int nextEdgeIndex;

        #endregion

        #region Private methods

        private void initialize()
        {
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.Fence;
            LoadVertexList();
            G.Layers.AssignLayer(this);
        }

        #endregion

        #region Container methods

        /// <summary>
        /// Children get false and the record gets true. A snapshot is then pushed, and the redo
        /// history is dropped because a new action starts a new branch.
        /// </summary>
        public override void Do(bool cascade)
        {
            foreach (SYRITIAEdge edge in edgeList)
                edge.Do(false);

            foreach (SYRITIAVertex vertex in vertexList)
                vertex.Do(false);

            fence.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        /// <summary>
        /// Unlike Redo, Undo undoes the children whatever cascade is. The present state is
        /// snapshotted onto the redo stack before the popped snapshot is restored, so Redo can
        /// return to it. LoadVertexList then rebuilds the handles from whatever Items the record
        /// now holds.
        /// </summary>
        public override void Undo(bool cascade)
        {
            if (undoStack.Count <= 0)
                return;

            foreach (SYRITIAEdge edge in edgeList)
                edge.Undo(false);

            foreach (SYRITIAVertex vertex in vertexList)
                vertex.Undo(false);

            fence.Undo(true);
            SaveState();
            redoStack.Push(currentState);
            currentState = (SYRITIAFence)undoStack.Pop();
            RestoreState();
            LoadVertexList();
        }

        public override void Redo(bool cascade)
        {
            // Like Undo, Redo returns early when the redo stack is empty. Child edges and vertices
            // are only redone on a cascading call.
            if (redoStack.Count <= 0)
                return;

            if (cascade)
            {
                foreach (SYRITIAEdge edge in edgeList)
                    edge.Redo(false);

                foreach (SYRITIAVertex vertex in vertexList)
                    vertex.Redo(false);
            }

            // The record step and the snapshot swap run whatever cascade is, mirroring Undo with
            // the two stacks reversed.
            fence.Redo(true);
            SaveState();
            undoStack.Push(currentState);
            currentState = (SYRITIAFence)redoStack.Pop();
            RestoreState();
            LoadVertexList();
        }

        /// <summary>
        /// Vertex positions are not captured here. They live on the fence record, whose own Undo
        /// and Redo are called next to this snapshot.
        /// </summary>
        public override void SaveState()
        {
            currentState = new SYRITIAFence();
            currentState.mouseLatitude.Decimal = mouseLatitude.Decimal;
            currentState.mouseLongitude.Decimal = mouseLongitude.Decimal;
            currentState.nextEdgeIndex = nextEdgeIndex;
        }

        /// <summary>
        /// The restored nextEdgeIndex is recounted straight away by LoadVertexList in both Undo and
        /// Redo.
        /// </summary>
        public override void RestoreState()
        {
            mouseLatitude.Decimal = currentState.mouseLatitude.Decimal;
            mouseLongitude.Decimal = currentState.mouseLongitude.Decimal;
            nextEdgeIndex = currentState.nextEdgeIndex;
        }

        #endregion

        #region Business logic methods

        /// <summary>
        /// Removes the old handles from their layers first, so that stale vertices and edges do not
        /// stay on the map. With fewer than 2 items both lists stay empty and no handles exist.
        /// </summary>
        public void LoadVertexList()
        {
            foreach (SYRITIAVertex vertex in vertexList)
                G.Layers.RemoveShapeFromLayer(vertex);

            vertexList.Clear();

            foreach (SYRITIAEdge edge in edgeList)
                G.Layers.RemoveShapeFromLayer(edge);

            edgeList.Clear();

            nextEdgeIndex = 0;
            int itemCount = fence.Items.Count;

            if (itemCount < 2)
                return;

            for (int i = 0; i < itemCount; i++)
            {
                // Each item must be a Vertex. The index is written to both the shape and the
                // record so that both agree with the list position.
                var v = new SYRITIAVertex((Vertex)fence.Items[i]);
                v.Index = i;
                var vertex = (Vertex)v.SceneryObject;
                vertex.Index = i;
                v.Draw(DrawType.Hidden);
                vertexList.Add(v);
                v.Parent = this;

                // Each vertex after the first gets an edge from the previous vertex. For example,
                // 3 vertices give edge 0 (v0 to v1) and edge 1 (v1 to v2), with no closing edge
                // back to v0. Both endpoints list the edge in their Items.
                if (i > 0)
                {
                    var edge = new SYRITIAEdge(vertexList[i - 1], VertexList[i], this);
                    edge.Parent = this;
                    edge.Index = nextEdgeIndex;
                    nextEdgeIndex++;
                    edgeList.Add(edge);
                    vertexList[i - 1].Items.Add(edge);
                    vertexList[i].Items.Add(edge);
                }
            }

            // The vertex handles are added to their layers only after every edge has been built.
            foreach (SYRITIAVertex vertex in vertexList)
                vertex.Layer.AddChild(vertex);
        }

        /// <summary>
        /// Inserts a new record item at edge.EndIndex. For an edge from vertex 1 to vertex 2 with
        /// EndIndex 2, the new vertex takes index 2 and the old vertex 2 becomes 3. Its position
        /// comes from InLineInsertedVertex applied to the mouse point.
        /// </summary>
        public void InsertVertex(SYRITIAEdge edge, PInputEventArgs e)
        {
            var vertex = (Vertex)fence.InsertItem("Vertex", edge.EndIndex);
            vertex.Position = edge.InLineInsertedVertex(U.GetCurrentMouseCoordinates(e));
            LoadVertexList();
            Draw(DrawType.Selected);
        }

        /// <summary>
        /// A two-vertex fence cannot drop a vertex and keep the two vertices LoadVertexList needs.
        /// In that case the whole fence is removed from its parent record and its layer, and null
        /// is returned, so callers must treat null as "fence gone". Otherwise the method returns
        /// this after a rebuild.
        /// </summary>
        public SYRITIAShapeBase DeleteVertex(SYRITIAVertex syritiaVertex)
        {
            if (vertexList.Count == 2)
            {
                fence.Parent.RemoveItem(fence);
                Layer.RemoveChild(this);

                foreach (SYRITIAVertex vertex in vertexList)
                    G.Layers.RemoveShapeFromLayer(vertex);

                vertexList.Clear();

                foreach (SYRITIAEdge edge in edgeList)
                    G.Layers.RemoveShapeFromLayer(edge);

                edgeList.Clear();
                return null;
            }

            var vertexToRemove = (Vertex)syritiaVertex.SceneryObject;
            fence.RemoveItem(vertexToRemove);
            G.Layers.RemoveShapeFromLayer(syritiaVertex);
            vertexList.Remove(syritiaVertex);
            LoadVertexList();
            Draw(DrawType.Selected);
            return this;
        }

        #endregion

        #region Visual methods

        /// <summary>
        /// Zeroing the offsets means the outline is drawn only from vertex coordinates. Handle
        /// children are cleared so that doDrawing can redraw them.
        /// </summary>
        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            this.OffsetX = 0;
            this.OffsetY = 0;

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

        /// <summary>
        /// Only records where the drag began.
        /// </summary>
        public override void StartDrag(PInputEventArgs e)
        {
            startDragPosition = e.Position;
        }

        public override void StartDrag()
        {
            // Dragging the fence drags each of its vertices; each item must already carry its
            // SYRITIAVertex as Tag.
            foreach (Vertex vertex in fence.Items)
            {
                var syritiaVertex = (SYRITIAVertex)vertex.Tag;
                syritiaVertex.StartDrag();
            }
        }

        /// <summary>
        /// Each vertex shape is moved by the drag size and then ends its own drag.
        /// </summary>
        public override void EndDrag(SizeF s)
        {
            foreach (Vertex vertex in fence.Items)
            {
                var syritiaVertex = (SYRITIAVertex)vertex.Tag;
                syritiaVertex.OffsetBy(s.Width, s.Height);
                syritiaVertex.EndDrag();
            }
        }

        public override void EndDrag()
        {
            // The moved fence stands at its vertices' centroid, as a new one does.
            fence.Centroid();
        }

        /// <summary>
        /// Rotates about the centroid, which is computed first. Each vertex moves to the point at
        /// the given bearing offset from the centroid. Nothing is redrawn here.
        /// </summary>
        public void Rotate(double heading)
        {
            SceneryObject.Centroid();

            foreach (SceneryBase vertex in SceneryObject.Items)
            {
                var t = FSCoordMath.TerminalCoordinatesByBearingOffset(SceneryObject.Position, vertex.Position, heading,
                    FSEnvironment.CoordMathMethod);

                vertex.Position.Latitude.Decimal = t.Latitude.Decimal;
                vertex.Position.Longitude.Decimal = t.Longitude.Decimal;
            }
        }

        /// <summary>
        /// Hidden draws nothing. The other branches join the record's points in order, so n
        /// vertices give n - 1 segments in an open line.
        /// </summary>
        private void doDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:
                    return;
                case DrawType.Normal:
                {
                    points.Clear();

                    // Fence-type records are drawn in black and any other type in chocolate. All
                    // handles stay hidden.
                    Pen = fence.Type == Flightsim.Enumerations.SceneryObjectType.Fence
                        ? new Pen(Brushes.Black, 1.5f)
                        : new Pen(Brushes.Chocolate, 1.5f);

                    foreach (Vertex vertex in fence.Items)
                        points.Add(CoordinateTransforms.CoordinatesToOffsetXY(vertex, FSEnvironment.CoordMathMethod));

                    int pointCount = points.Count;

                    for (int i = 0; i < pointCount - 1; i++)
                        AddLine(points[i].X, points[i].Y, points[i + 1].X, points[i + 1].Y);

                    foreach (SYRITIAVertex vertex in vertexList)
                        vertex.Draw(DrawType.Hidden);

                    foreach (SYRITIAEdge edge in edgeList)
                        edge.Draw(DrawType.Hidden);

                    SetColors();
                    break;
                }
                case DrawType.Selected:
                {
                    points.Clear();

                    // Takes the pen color from the color settings. Only selected vertices show a
                    // handle, and edge handles appear only while the fence is unlocked.
                    Pen = new Pen(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM), 2.5f);

                    foreach (Vertex vertex in fence.Items)
                        points.Add(CoordinateTransforms.CoordinatesToOffsetXY(vertex, FSEnvironment.CoordMathMethod));

                    int pointCount = points.Count;

                    for (int i = 0; i < pointCount - 1; i++)
                        AddLine(points[i].X, points[i].Y, points[i + 1].X, points[i + 1].Y);

                    foreach (SYRITIAVertex vertex in vertexList)
                        vertex.Draw(vertex.IsSelected ? DrawType.Selected : DrawType.Hidden);

                    foreach (SYRITIAEdge edge in edgeList)
                        edge.Draw(fence.LockStatus == Flightsim.Enumerations.LockStatus.Unlocked
                            ? DrawType.Selected
                            : DrawType.Hidden);
                    break;
                }
            }
        }

        /// <summary>
        /// Left empty. The Normal branch calls it, but the pen chosen there already sets the color.
        /// </summary>
        public override void SetColors()
        {
        }

        #endregion

        #region Properties

        /// <summary>
        /// The setter replaces the list outright. LoadVertexList clears and refills whatever list
        /// is set here.
        /// </summary>
        public List<SYRITIAEdge> EdgeList
        {
            get { return edgeList; }
            set { edgeList = value; }
        }

        public List<SYRITIAVertex> VertexList
        {
            get { return vertexList; }
            set { vertexList = value; }
        }

        #endregion
    }
}
