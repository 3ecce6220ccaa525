using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using UMD.HCIL.Piccolo;
using System.Drawing;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using UMD.HCIL.Piccolo.Nodes;
using UMD.HCIL.Piccolo.Event;
using WelnoVex.Flightsim.Enumerations;
using SYRITIA_GroundPolys;
using WelnoVex.Flightsim.Helpers;


namespace WelnoVex.AirportDesignEditor.Shapes
{
    using AirportDesignEditor.Enumerations;
    using AirportDesignEditor.Helpers;
    using AirportDesignEditor.Interfaces;
    using Flightsim.Enumerations;
    using Flightsim.Helpers;
    using Flightsim.Scenery.SceneryElement;
    using Flightsim.Types;
    using TracerX;

    /// <summary>
    /// The <see cref="SYRITIACustomGroundLine"/> class implements a sceneryobject (<see cref="CustomGroundLine"/>) and all
    /// the functionality needed to draw and manipulate the sceneryobject.
    /// </summary>
    [Serializable]
    public class SYRITIACustomGroundLine : SYRITIAShapeBase, IVertexBasedShape, ICustomGroundShape
    {
        /// <summary>
        /// The <see cref="CustomGroundLine"/> object is created by the underlying class.
        /// </summary>
        private readonly CustomGroundLine customGroundLine;
        /// <summary>
        /// Snapshot pushed onto the undo or redo stack; only the mouse position and the next edge
        /// index are copied into it, not the vertex or edge lists.
        /// </summary>
        private SYRITIACustomGroundLine currentState;
        private bool edited;
        private readonly List<PointF> points = new List<PointF>();
        private readonly FSLatitude mouseLatitude = new FSLatitude();
        private readonly FSLongitude mouseLongitude = new FSLongitude();

        /// <summary>
        /// Rebuilt from customGroundLine.Items by LoadVertexList; entry i always wraps Items[i] and
        /// carries Index i.
        /// </summary>
        private List<SYRITIAVertex> vertexList = new List<SYRITIAVertex>();

        /// <summary>
        /// Gets or sets the list of edges that define the polygon.
        /// </summary>
        /// <value>A list of all the edges.</value>
        public List<SYRITIAEdge> EdgeList
        {
            get { return edgeList; }
            set { edgeList = value; }
        }

        /// <summary>
        /// Gets or sets a list of vertices that define the polygon.
        /// </summary>
        /// <value>A list of all the vertices.</value>
        public List<SYRITIAVertex> VertexList
        {
            get { return vertexList; }
            set { vertexList = value; }
        }

        private List<SYRITIAEdge> edgeList = new List<SYRITIAEdge>();
        /// <summary>
        /// Counts the edges built by LoadVertexList, so after a load with n vertices it equals n -
        /// 1 (for example 5 vertices give edge indices 0 to 4 and a value of 4... no, 0 to 3 and a
        /// value of 4 minus 1, that is 4 edges and a value of 4).
        /// </summary>
        private int nextEdgeIndex = 0;

        #region Constructors

        /// <summary>
        /// The default constructor.
        /// </summary>
        public SYRITIACustomGroundLine()
        {
        }

        /// <summary>
        /// The constructor accepting a <see cref="CustomGroundLine"/> object to wrap.
        /// </summary>
        /// <param name="customGroundLine">The <see cref="CustomGroundLine"/> object to wrap.</param>
        public SYRITIACustomGroundLine(CustomGroundLine customGroundLine)
        {
            this.sceneryObject = customGroundLine;
            this.customGroundLine = customGroundLine;
            // The wrapper takes the scenery object's name, and the Tag set next links the scenery
            // object back to this wrapper; StartDrag and EndDrag reach each SYRITIAVertex through the
            // Tag of its Vertex in the same way.
            this.displayName = this.customGroundLine.Name;
            this.customGroundLine.Tag = this;
            this.initialize();
        }

        private void initialize()
        {
            this.drawn = false;
            this.IsDraggable = true;
            this.shapeType = ShapeType.CustomGroundLine;

            // Vertices and edges must exist before the layer is assigned, because LoadVertexList
            // adds each vertex to its layer.
            LoadVertexList();
            G.Layers.AssignLayer(this);
        }

        #endregion

        #region Operations

        /// <summary>
        /// Since a <see cref="SYRITIACustomGroundLine"/> may be made up of other shapes, it is declared as public.  
        /// This method calls the appropriate <see cref="SaveState"/> method and pushes the
        /// saved state on the Undo stack.
        /// </summary>
        /// <param name="cascade">True calls this method on all sub-shapes, False does not.</param>
        public override void Do(bool cascade)
        {
            // Sub-shapes are called with cascade false so they save only their own state; the line
            // then saves the scenery object and itself, and any new Do clears the redo history.
            foreach (SYRITIAEdge edge in this.edgeList)
            {
                edge.Do(false);
            }

            foreach (SYRITIAVertex vertex in this.vertexList)
            {
                vertex.Do(false);
            }

            this.customGroundLine.Do(true);
            SaveState();
            this.undoStack.Push(this.currentState);
            this.redoStack.Clear();
        }

        /// <summary>
        /// Restores the previous state from the Undo stack.
        /// </summary>
        /// <param name="cascade">True calls this method on all sub-shapes, False does not.</param>
        public override void Undo(bool cascade)
        {
            // With nothing to undo, this returns early so the Pop further down cannot throw on an
            // empty stack.
            if (this.undoStack.Count <= 0)
            {
                return;
            }

            foreach (SYRITIAEdge value in this.edgeList)
            {
                value.Undo(false);
            }
            foreach (SYRITIAVertex value in this.vertexList)
            {
                value.Undo(false);
            }

            this.customGroundLine.Undo(true);
            // The present state is saved to the redo stack before the popped one is restored, so
            // Redo can return to it.
            SaveState();
            this.redoStack.Push(this.currentState);
            this.currentState = (SYRITIACustomGroundLine)this.undoStack.Pop();
            RestoreState();
            // The scenery object's vertices may have changed under Undo, so the visual vertices
            // and edges are rebuilt from it.
            LoadVertexList();
        }

        /// <summary>
        /// Restores the next state from the Redo stack.
        /// </summary>
        /// <param name="cascade">True calls this method on all sub-shapes, False does not.</param>
        public override void Redo(bool cascade)
        {
            // Only the sub-shape calls depend on cascade; with nothing to redo, this returns early
            // so the Pop below cannot throw on an empty stack.
            if (this.redoStack.Count <= 0)
            {
                return;
            }

            if (cascade)
            {
                foreach (SYRITIAEdge e in this.edgeList)
                {
                    e.Redo(false);
                }

                foreach (SYRITIAVertex v in this.vertexList)
                {
                    v.Redo(false);
                }
            }

            this.customGroundLine.Redo(true);
            SaveState();
            this.undoStack.Push(this.currentState);
            this.currentState = (SYRITIACustomGroundLine)this.redoStack.Pop();
            RestoreState();
            LoadVertexList();
        }

        /// <summary>
        /// Saves the current state of the shape in preparation for a Do, Redo or Undo.
        /// </summary>
        public override void SaveState()
        {
            // The object initializers for mouseLatitude and mouseLongitude set Decimal on the
            // fields the new instance already created, because those fields are readonly and
            // cannot be replaced.
            this.currentState = new SYRITIACustomGroundLine
            {
                mouseLatitude =
                {
                    Decimal = this.mouseLatitude.Decimal
                },
                mouseLongitude =
                {
                    Decimal = this.mouseLongitude.Decimal
                },
                nextEdgeIndex = this.nextEdgeIndex
            };
        }

        /// <summary>
        /// Reload the state from the last setting.
        /// </summary>
        public override void RestoreState()
        {
            this.mouseLatitude.Decimal = this.currentState.mouseLatitude.Decimal;
            this.mouseLongitude.Decimal = this.currentState.mouseLongitude.Decimal;
            this.nextEdgeIndex = this.currentState.nextEdgeIndex;
        }

        /// <summary>
        /// An accessor that returns a description of the properties of this <see cref="SYRITIACustomGroundLine"/>.
        /// </summary>
        /// <returns>A string describing the layer, widths and textures of this <see cref="SYRITIACustomGroundLine"/>.</returns>
        public override string Name()
        {
            StringBuilder strbXML = new StringBuilder();

            strbXML.AppendLine("Custom Ground Line");
            // An invalid line shows only this notice, so none of the property getters below are
            // read for it.
            if (!this.customGroundLine.IsValid)
            {
                strbXML.AppendLine("This GP Line is not valid due to bug 11062");
                strbXML.AppendLine("and cannot be used.  Please delete it and");
                strbXML.AppendLine("add a new one");
                return strbXML.ToString();
            }

            strbXML.AppendLine("GP Layer: " + this.customGroundLine.GpLayer);
            // The format always prints at least one decimal and at most four; for example 2
            // becomes "2.0" and 1.23456 becomes "1.2346".
            strbXML.AppendLine("Line Width: " + this.customGroundLine.MainLineWidth.ToString("######0.0###"));
            var t = this.customGroundLine.MainTexture;
            strbXML.AppendLine("Main Texture: " + t);
            strbXML.AppendLine("Type: " + this.customGroundLine.TextureType);
            strbXML.AppendLine("Back Texture: " + this.customGroundLine.BackingOutlineTexture);
            strbXML.AppendLine("Back Width: " + this.customGroundLine.BackingOutlineWidth.ToString("######0.0###"));

            return strbXML.ToString();
        }

        /// <summary>
        /// Returns the type of polygon.
        /// </summary>
        /// <returns>The type of polygon as a string.</returns>
        public override string ShortName()
        {
            return "Custom Ground Line";
        }

        /// <summary>
        /// Remove any old vertex and edge's and build up a new list by scanning the
        /// <see cref="CustomGroundLine"/> Additionally, assign each <see cref="SYRITIAVertex"/>
        /// an index based on it's position in the list.
        /// </summary>
        public void LoadVertexList()
        {
            // Remove the current visuals
            foreach (SYRITIAVertex vertex in this.vertexList)
            {
                // The old visuals are taken off their layers before the lists are cleared;
                // otherwise stale nodes would stay on the canvas.
                G.Layers.RemoveShapeFromLayer(vertex);
            }

            this.vertexList.Clear();

            // Remove the current visuals
            foreach (SYRITIAEdge edge in this.edgeList)
            {
                G.Layers.RemoveShapeFromLayer(edge);
            }

            this.edgeList.Clear();
            this.nextEdgeIndex = 0;

            // Now reload the vertices and edges
            int vertexCount = this.customGroundLine.Items.Count;
            // With fewer than two items no edge can form, so the vertex and edge lists are left
            // empty.
            if (vertexCount < 2)
            {
                return;
            }

            for (int i = 0; i < vertexCount; i++)
            {
                SYRITIAVertex syritiaVertex1 = new SYRITIAVertex((Vertex)this.customGroundLine.Items[i])
                {
                    Index = i
                };
                Vertex sceneryVert = (Vertex)syritiaVertex1.SceneryObject;
                // The index is written to the wrapped Vertex too, so the scenery object and its
                // wrapper agree on position in the list.
                sceneryVert.Index = i;
                syritiaVertex1.Draw(DrawType.Hidden);
                this.vertexList.Add(syritiaVertex1);

                // Set the parent to where it belongs
                syritiaVertex1.Parent = this;

                // Draw the edges
                if (i <= 0)
                {
                    continue;
                }

                SYRITIAEdge syritiaEdge = new SYRITIAEdge(this.vertexList[i - 1], this.VertexList[i], this);

                // Set the parent to where it belongs
                syritiaEdge.Parent = this;
                syritiaEdge.Index = this.nextEdgeIndex;
                this.nextEdgeIndex++;

                this.edgeList.Add(syritiaEdge);

                // Each edge is registered on both of its end vertices, so an inner vertex holds
                // two edges and an end vertex holds one.
                this.vertexList[i - 1].Items.Add(syritiaEdge);
                this.vertexList[i].Items.Add(syritiaEdge);
            }

            // Vertices are added to their layers only after every edge has been attached.
            foreach(SYRITIAVertex vertex in this.vertexList) {
                // Render everything on the appropriate layer
                vertex.Layer.AddChild(vertex);
            }
        }

        /// <summary>
        /// Inserts a new <see cref="SYRITIAVertex"/> into this line on the given edge, at the current mouse position.
        /// </summary>
        /// <param name="edge">The <see cref="SYRITIAEdge"/> into which the new <see cref="SYRITIAVertex"/> is inserted.</param>
        /// <param name="e">The event args</param>
        public void InsertVertex(SYRITIAEdge edge, PInputEventArgs e)
        {
            // Insert the vertex into the existing list.
            Vertex newVertex = (Vertex)this.customGroundLine.InsertItem("Vertex", edge.EndIndex);
            newVertex.Position = edge.InLineInsertedVertex(U.GetCurrentMouseCoordinates(e));

            // Inserting shifts every later index, so the lists are rebuilt rather than patched.
            this.LoadVertexList();

            Draw(DrawType.Selected);
        }

        /// <summary>
        /// Deletes a selected<see cref="SYRITIAVertex"/> in this polygon.
        /// </summary>
        /// <param name="syritiaVertex">The <see cref="SYRITIAVertex"/> to be deleted.</param>
        /// <returns>The new SYRITIAShape in case the Parent needs to know.</returns>
        public SYRITIAShapeBase DeleteVertex(SYRITIAVertex syritiaVertex)
        {
            // If we're deleting the next to the last vertex, we must delete the entire polygon.
            if (this.vertexList.Count == 2)
            {
                // Remove this polygon from the scenery object collection.
                this.customGroundLine.Parent.RemoveItem(this.customGroundLine);

                // Remove all of the edges and vertices
                G.Layers.RemoveShapeFromLayer(this);

                foreach (SYRITIAVertex v in this.vertexList)
                {
                    G.Layers.RemoveShapeFromLayer(v);
                }

                this.vertexList.Clear();

                foreach (SYRITIAEdge edge in this.edgeList)
                {
                    G.Layers.RemoveShapeFromLayer(edge);
                }

                this.edgeList.Clear();

                return null;  // Nobody should use this
            }

            // The vertex is removed from the scenery object first; LoadVertexList then rebuilds
            // the edges from what remains.
            Vertex vertex = (Vertex)syritiaVertex.SceneryObject;

            // Remove the old vertex from the sceneryobject.  
            this.customGroundLine.RemoveItem(vertex);

            G.Layers.RemoveShapeFromLayer(syritiaVertex);
            this.vertexList.Remove(syritiaVertex);

            // Remove the vertex from the edges and refresh the visuals
            LoadVertexList();  // Calls the zoomed draw on the contained vertices and edges
            Draw(DrawType.Selected); // Redraw this shape and it's components as Selected

            return this;
        }

        /// <summary>
        /// Draws a <see cref="SYRITIACustomGroundLine"/> after it has been added/edited.
        /// </summary>
        /// <param name="drawType">The way to draw the shape.</param>
        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);

            // Reset the SYRITIACustomGroundLine
            this.OffsetX = 0.0f;
            this.OffsetY = 0.0f;

            // Reset the components and child nodes
            foreach (SYRITIAVertex vertex in this.vertexList)
            {
                // Children are cleared on each vertex and edge so that redrawing does not stack
                // duplicate visuals.
                vertex.Reset();
                vertex.RemoveAllChildren();
            }

            foreach (SYRITIAEdge edge in this.edgeList)
            {
                edge.Reset();
                edge.RemoveAllChildren();
            }

            this.drawn = true;

            this.doDrawing(drawType);
        }

        /// <summary>
        /// Do the actual drawing of this ground line.
        /// </summary>
        /// <param name="drawType">The way to draw the shape.</param>
        private void doDrawing(DrawType drawType)
        {
            int pointCount;

            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    // Ok, let's compress the pointD into points (PointF)
                    this.points.Clear();
                    foreach (Vertex vertex in this.customGroundLine.Items)
                    {
                        // Each vertex is converted to canvas offsets and consecutive points are
                        // joined, so n points give n - 1 segments and the line stays open.
                        this.points.Add(CoordinateTransforms.CoordinatesToOffsetXY(vertex, FSEnvironment.CoordMathMethod));
                    }

                    pointCount = this.points.Count;
                    for (int i = 0; i < pointCount - 1; i++)
                    {
                        this.AddLine(this.points[i].X, this.points[i].Y, this.points[i + 1].X, this.points[i + 1].Y);
                    }

                    foreach (SYRITIAVertex vertex in this.vertexList)
                    {
                        // In Normal mode, vertices and edges are hidden and only the line itself
                        // is drawn, in SetColors colors.
                        vertex.Draw(DrawType.Hidden);
                    }

                    foreach (SYRITIAEdge edge in this.edgeList)
                    {
                        edge.Draw(DrawType.Hidden);
                    }

                    this.SetColors();
                    break;
                case DrawType.Selected:
                    // Ok, let's compress the pointD into points (PointF)
                    this.points.Clear();
                    // The selected pen uses the main line width only; the backing outline width is
                    // used by SetColors alone.
                    this.Pen = new Pen(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM), customGroundLine.MainLineWidth);
                    foreach (Vertex vertex in this.customGroundLine.Items)
                    {
                        this.points.Add(CoordinateTransforms.CoordinatesToOffsetXY(vertex, FSEnvironment.CoordMathMethod));
                    }

                    pointCount = this.points.Count;
                    for (int i = 0; i < pointCount - 1; i++)
                    {
                        this.AddLine(this.points[i].X, this.points[i].Y, this.points[i + 1].X, this.points[i + 1].Y);
                    }

                    foreach (SYRITIAVertex vertex in this.vertexList)
                    {
                        vertex.Draw(vertex.IsSelected ? DrawType.Selected : DrawType.Hidden);
                    }

                    foreach (SYRITIAEdge edge in this.edgeList)
                    {
                        // Edge handles are shown only while the line is unlocked, so a locked line
                        // cannot be edited through its edges.
                        edge.Draw(this.customGroundLine.LockStatus == LockStatus.Unlocked ? DrawType.Selected : DrawType.Hidden);
                    }

                    break;
            }
        }

        /// <summary>
        /// Save the start position of the mouse on dragging the shape.
        /// </summary>
        /// <param name="e">The InputEventArgs containing the start drag position.</param>
        public override void StartDrag(PInputEventArgs e)
        {
            this.startDragPosition = e.Position;
        }

        /// <summary>
        /// Tells each vertex that defines the polygon that we're starting a move.
        /// Changes in vertex location affect both shapes on the edge it defines in this polygon.
        /// </summary>
        public override void StartDrag()
        {
            // This relies on every item's Tag being its SYRITIAVertex; LoadVertexList must have run
            // for the cast to succeed.
            foreach (Vertex vertex in this.customGroundLine.Items)
            {
                SYRITIAVertex sv = (SYRITIAVertex)vertex.Tag;
                sv.StartDrag();
            }
        }

        /// <summary>
        /// Sets the location of each vertex in the polygon..
        /// </summary>
        /// <param name="s">The delta by which to offset each vertex.</param>
        public override void EndDrag(SizeF s)
        {
            foreach (Vertex vertex in this.customGroundLine.Items)
            {
                SYRITIAVertex sv = (SYRITIAVertex)vertex.Tag;
                // Every vertex is shifted by the same delta, so the whole line moves without
                // changing shape.
                sv.OffsetBy(s.Width, s.Height);
                sv.EndDrag();
            }
        }

        /// <summary>
        /// Rotates this object around the center point by a given heading.
        /// </summary>
        /// <param name="heading">The heading to rotate by.</param>
        public void Rotate(double heading)
        {
            // The centroid is computed first because the rotation below pivots each item around
            // SceneryObject.Position.
            this.SceneryObject.Centroid();
            foreach (SceneryBase eElements in this.SceneryObject.Items)
            {
                FSPoint newCoordinates = FSCoordMath.TerminalCoordinatesByBearingOffset(this.SceneryObject.Position, eElements.Position, heading, FSEnvironment.CoordMathMethod);
                eElements.Position.Latitude.Decimal = newCoordinates.Latitude.Decimal;
                eElements.Position.Longitude.Decimal = newCoordinates.Longitude.Decimal;
            }
        }

        #endregion

       

        /// <summary>
        /// Bring up the editor that lets the user edit the properties of this SYRITIACustomGroundLine.
        /// </summary>
        /// <returns>True if the user clicked Save</returns>
        public bool EditProperties()
        {
            // The GP_ConfirmEdit handler sets edited, and it is read after GP_Create returns; the
            // handler is detached again so the editor holds no reference to this shape.
            SYRITIA_GroundPolys.SYRITIA_GroundPolys gpEditor = new SYRITIA_GroundPolys.SYRITIA_GroundPolys();
            gpEditor.GP_ConfirmEdit += ConfirmPropertiesEdit;
            gpEditor.GP_Create(this.customGroundLine.SerializeForGpEdit());
            gpEditor.GP_ConfirmEdit -= ConfirmPropertiesEdit;

            return this.edited;
        }

        /// <summary>
        /// When we return from the gpEditor, save data will be set for us.
        /// </summary>
        /// <param name="editConfirmed">1 means OK, anything else is a cancel</param>
        /// <param name="saveData">The DataObject that contains our data.</param>
        private void ConfirmPropertiesEdit(int editConfirmed, DataObject saveData)
        {
            // Only a value of 1 applies the edit; any other value leaves the line unchanged.
            this.edited = editConfirmed == 1;
            if (!this.edited)
            {
                return;
            }

            this.customGroundLine.DeSerializeFromGpEditor(saveData);
            // The layer is derived from GpLayer; for example GpLayer 20 puts the shape on layer
            // 48.
            G.Layers.ChangeLayer(this, 68 - customGroundLine.GpLayer);
            Draw(DrawType.Selected);
        }

        /// <summary>
        /// Calls the Ground Polygon editor to allow the user to edit these properties.
        /// </summary>
        public void UpdateProperties()
        {
            SYRITIA_GroundPolys.SYRITIA_GroundPolys gpEditor = new SYRITIA_GroundPolys.SYRITIA_GroundPolys();
            gpEditor.GP_ConfirmEdit += ConfirmPropertiesEdit;
            DataObject dataOut = customGroundLine.SerializeForGpUpdate();
            gpEditor.GP_Create(new DataObject(dataOut));
            gpEditor.GP_ConfirmEdit -= ConfirmPropertiesEdit;
        }

        public override void SetColors()
        {
            float width = this.customGroundLine.MainLineWidth;
            // The pen takes the larger of the main and backing widths; for example a main width of
            // 1 and a backing width of 3 give a pen of 3.
            if (this.customGroundLine.BackingOutlineWidth > this.customGroundLine.MainLineWidth)
            {
                width = this.customGroundLine.BackingOutlineWidth;
            }

            this.Pen = G.Night ? new Pen(System.Windows.Forms.ControlPaint.Dark(Color.BlueViolet, G.NightDarkenFactor), width) : new Pen(Color.BlueViolet, width);
        }
    }  // End Class
}
