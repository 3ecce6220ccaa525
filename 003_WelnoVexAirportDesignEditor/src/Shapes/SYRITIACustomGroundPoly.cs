using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using SYRITIA_GroundPolys;
using AMS.Profile;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Interfaces;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using WelnoVex.General;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Event;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// Screen shape for a custom ground polygon. It keeps one SYRITIAVertex for each data vertex and
    /// one closing SYRITIAEdge for each side.
    /// </summary>
    [Serializable]
    public class SYRITIACustomGroundPoly : SYRITIAShapeBase, IVertexBasedShape, ICustomGroundShape
    {
        private readonly CustomGroundPoly customGroundPoly;

        private List<SYRITIAEdge> edgeList = new List<SYRITIAEdge>();

        private List<PointF> points = new List<PointF>();

        private List<SYRITIAVertex> vertexList = new List<SYRITIAVertex>();

        private int nextEdgeIndex;

        private SYRITIACustomGroundPoly currentState;

        private DrawType currentDrawType;

        private DrawType lastDrawType;

        private SYRITIAApronEdge apronEdge;

        private bool hidden;

        private readonly FSLatitude mouseLatitude = new FSLatitude();

        private readonly FSLongitude mouseLongitude = new FSLongitude();

        private bool edited;

        public SYRITIACustomGroundPoly()
        { }

        public SYRITIACustomGroundPoly(CustomGroundPoly pCustomGroundPoly)
        {
            sceneryObject = pCustomGroundPoly;
            customGroundPoly = pCustomGroundPoly;
            displayName = pCustomGroundPoly.Name;

            // Back-reference from the data object to this shape.
            pCustomGroundPoly.Tag = this;

            Initialize();
        }

        private void Initialize()
        {
            drawn = false;
            IsDraggable = true;

            // set the shape type
            shapeType = ShapeType.CustomGroundPoly;

            // load the vertex list
            LoadVertexList();

            Pen = null;
            Brush = null;

            //set the transparency to 255 (opaque) for any existing asv2 polys
            if (customGroundPoly.Transparency == 0)
            {
                // Color.Transparent has R = 255, so a stored transparency of 0 becomes 255, which
                // is opaque.
                customGroundPoly.Transparency = Color.Transparent.R;
            }

            // Layer assignment comes last, after the vertex list and the transparency are set.
            G.Layers.AssignLayer(this);
        }
        /// <summary>
        /// The order is edges, then vertices, then the data polygon, and only then this shape's
        /// state. Edges and vertices get cascade false.
        /// </summary>
        public override void Do(bool cascade)
        {
            foreach (var edge in edgeList)
            {
                edge.Do(false);
            }

            foreach (var vertex in vertexList)
            {
                vertex.Do(false);
            }
            // do the subsidiary items
            customGroundPoly.Do(true);


            // save the restore state
            SaveState();

            // push to the undo stack
            undoStack.Push(currentState);

            // clea the redo stack
            redoStack.Clear();
        }

        public override void Undo(bool cascade)
        {
            if (undoStack.Count > 0)
            {
                foreach (var edge in edgeList)
                {
                    edge.Undo(false);
                }

                foreach (var vertex in vertexList)
                {
                    vertex.Undo(false);
                }

                // undo subsidiary items
                customGroundPoly.Undo(true);


                // save the restore state
                SaveState();

                // push the current states onto the redo stack
                redoStack.Push(currentState);

                // update the current state from the undo stack
                currentState = (SYRITIACustomGroundPoly)undoStack.Pop();

                // restore the state
                RestoreState();
                // The data vertices may have changed, so all vertex and edge shapes are rebuilt
                // from them.
                LoadVertexList();
            }
        }

        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                foreach (var edge in edgeList)
                {
                    edge.Redo(false);
                }

                foreach (var vertex in vertexList)
                {
                    vertex.Redo(false);
                }

                // redo subsidiary items
                customGroundPoly.Redo(true);

                // save the restore state
                SaveState();

                // push the current states onto the undo stack
                undoStack.Push(currentState);

                // update the current state from the undo stack
                currentState = (SYRITIACustomGroundPoly)redoStack.Pop();

                // restore the state
                RestoreState();
                // Rebuilt for the same reason as in Undo.
                LoadVertexList();
            }
        }

        public override void SaveState()
        {
        }

        public override void RestoreState()
        {
        }

        public override string Name()
        {
            StringBuilder sb = new StringBuilder();

            sb.AppendLine("Custom Ground Poly");

            // An invalid polygon shows only the warning text and none of its properties.
            if (!customGroundPoly.IsValid)
            {
                sb.AppendLine("This GP poly is not valid due to bug");
                sb.AppendLine("and cannot be used.  Please delete it and");
                sb.AppendLine("add a new one");
                return sb.ToString();
            }

            sb.AppendLine("GP Layer: " + customGroundPoly.GpLayer);
            string s = customGroundPoly.MainTexture;

            sb.AppendLine("Main Texture: " + s);
            sb.AppendLine("Outline Texture: " + customGroundPoly.OutLineTexture);
            sb.AppendLine("Outline Width: " + customGroundPoly.OutLineWidth);

            return sb.ToString();

        }

        public override string ShortName()
        {
            return "Custom Ground Poly";
        }

        public override void OnMouseEnter(PInputEventArgs e)
        {
            // process on a mose enter
            try
            {
                if (G.Settings != null)
                {
                    // Hover outlines can be switched off in the settings. The setting defaults to
                    // on.
                    if (!G.Settings.GetValue("GENERAL", "ShowAreaOutlines", true))
                        return;
                }


                // A selected polygon gets no hover outline. Selected drawing removes it anyway.
                if (selected)
                    return;

                // set the color of the edge
                Color edgeColor = Color.Black;

                // A new outline is created on every enter. OnMouseLeave removes it.
                apronEdge = new SYRITIAApronEdge(this, edgeColor);
                apronEdge.Draw(DrawType.Normal);

                base.OnMouseEnter(e);
            }
            catch (Exception)
            {
            }
        }

        public override void OnMouseLeave(PInputEventArgs e)
        {
            // process on a mouse leave
            try
            {
                // if this shape is selected return
                if (selected)
                    return;



                // Drops the hover outline, then redraws Normal unless the shape is hidden.
                G.Layers.RemoveShapeFromLayer(apronEdge);
                apronEdge = null;

                // reset the shape
                if (!hidden)
                    Draw(DrawType.Normal);

                base.OnMouseLeave(e);
            }
            catch
            {

            }
        }


        /// <summary>
        /// Rebuilds the shapes from scratch. Old vertex and edge shapes leave their layers, and
        /// edge numbering restarts at 0.
        /// </summary>
        public void LoadVertexList()
        {

            // clear the vertex list
            foreach (SYRITIAVertex vertex in vertexList)
            {
                // remove it from the layer
                G.Layers.RemoveShapeFromLayer(vertex);
            }
            vertexList.Clear();


            // clear the edge list
            foreach (SYRITIAEdge edge in edgeList)
            {
                // remove it from the layer
                G.Layers.RemoveShapeFromLayer(edge);
            }
            edgeList.Clear();
            nextEdgeIndex = 0;


            // can only draw polygons
            int itemsCount = customGroundPoly.Items.Count;
            // With fewer than three items there is no polygon. Both lists are left empty.
            if (itemsCount < 3)
                return;


            for (int i = 0; i < itemsCount; i++)
            {
                // get the x An y
                var vertexUi = new SYRITIAVertex((Vertex) customGroundPoly.Items[i]) {Index = i};

                Vertex vertexData = (Vertex) vertexUi.SceneryObject;
                // The data index and the shape index are kept equal to the position in Items.
                vertexData.Index = i;


                vertexUi.Draw(DrawType.Hidden);

                // add it to the list
                vertexList.Add(vertexUi);
                vertexUi.Parent = this;

                // add and draw the edge starting with the second item
                if (i > 0)
                {
                    // Each edge joins the previous vertex to this one and is registered on both of
                    // its vertices.
                    var edge = new SYRITIAEdge(vertexList[i - 1], VertexList[i], this)
                    {Parent = this, Index = nextEdgeIndex};
                    nextEdgeIndex++;

                    edgeList.Add(edge);
                    vertexList[i - 1].Items.Add(edge);
                    vertexList[i].Items.Add(edge);
                }
            }
            // draw the last edge
            if (itemsCount > 1)
            {
                // The closing edge joins the last vertex to the first. For example, 4 vertices
                // give edges 0-1, 1-2, 2-3 and 3-0, with indices 0 to 3.
                var edge = new SYRITIAEdge(vertexList[itemsCount - 1], vertexList[0], this)
                {Parent = this, Index = nextEdgeIndex};
                nextEdgeIndex++;

                edgeList.Add(edge);
                vertexList[itemsCount - 1].Items.Add(edge);
                vertexList[0].Items.Add(edge);
            }

            // add the vertices to the layer
            foreach (SYRITIAVertex vertex in vertexList)
            {
                // Vertices are added to their layers only after all edges have been built.
                vertex.Layer.AddChild(vertex);
            }
        }

        public void InsertVertex(SYRITIAEdge edge, PInputEventArgs e)
        {
            // insert a new vertex in the qge datastructure


            Vertex newVertex = (Vertex)customGroundPoly.InsertItem("Vertex", edge.EndIndex);

            // calculate  the position
            newVertex.Position = edge.InLineInsertedVertex(U.GetCurrentMouseCoordinates(e));

            // A new vertex takes the polygon's lock status.
            newVertex.LockStatus = customGroundPoly.LockStatus;
            // The rebuild renumbers the vertices and splits the edge into two.
            LoadVertexList();
            Draw(DrawType.Selected);
        }

        public SYRITIAShapeBase DeleteVertex(SYRITIAVertex syritiaVertex)
        {
            // do not allow the number of vertices to fall below 3
            if (vertexList.Count == 3)
            {
                // remove the shape from the data structure
                customGroundPoly.Parent.RemoveItem(customGroundPoly);

                // remove the shape from the display
                Layer.RemoveChild(this);

                // remove it from the list
                foreach (SYRITIAVertex vertex in vertexList)
                {
                    // remove it from the layer
                    G.Layers.RemoveShapeFromLayer(vertex);
                }
                vertexList.Clear();


                // clear the edge list
                foreach (SYRITIAEdge edge in edgeList)
                {
                    // remove it from the layer
                    G.Layers.RemoveShapeFromLayer(edge);
                }
                edgeList.Clear();


                // return null
                return null;
            }


            // save the vertex data
            Vertex vertexData = (Vertex)syritiaVertex.SceneryObject;

            // remove it from the data object
            customGroundPoly.RemoveItem(vertexData);

            // remove the shape from the layer
            G.Layers.RemoveShapeFromLayer(syritiaVertex);

            // delete it from the list
            vertexList.Remove(syritiaVertex);

            // reload the list
            LoadVertexList();

            // redraw
            Draw(DrawType.Selected);


            // Returns this shape while the polygon still exists.
            return this;

        }

        public override void Draw(DrawType drawType)
        {


            // draw it
            base.Draw(drawType);

            // the origin
            OffsetX = 0;
            // The polygon points are already offsets, so the shape origin stays at zero.
            OffsetY = 0;


            drawn = true;

            // reset all of the vertices and edges
            // remove them from the children
            foreach (SYRITIAVertex vertex in vertexList)
            {
                // Clears all vertex and edge geometry before any redraw, so old figures do not
                // pile up.
                vertex.Reset();
                vertex.RemoveAllChildren();
            }
            // reset all of the vertices and edges
            // remove them from the children
            foreach (SYRITIAEdge edge in edgeList)
            {
                edge.Reset();
                edge.RemoveAllChildren();
            }

            hidden = drawType == DrawType.Hidden;

            doDrawing(drawType);

            // This is set after doDrawing, so doDrawing still sees the previous selection state.
            selected = drawType == DrawType.Selected;
        }


        private void doDrawing(DrawType drawType)
        {
            PointF[] polyPoints = generatePoly();


            switch (drawType)
            {
                // hidden
                case DrawType.Hidden:
                    break;
                // normal - no selections outstanding
                case DrawType.Normal:
                    if (customGroundPoly.Items.Count < 2)
                        return;


                    AddPolygon(polyPoints);

                    SetColors();

                    // do not draw any shit
                    foreach (SYRITIAVertex vertex in vertexList)
                        vertex.Draw(DrawType.Hidden);

                    foreach (SYRITIAEdge edge in edgeList)
                        edge.Draw(DrawType.Hidden);


                    break;
                case DrawType.Selected:


                    // A selected polygon shows its edges, so the hover outline is removed.
                    if (apronEdge != null)
                    {
                        G.Layers.RemoveShapeFromLayer(apronEdge);
                        apronEdge = null;
                    }

                    // no otherobject draw the poly
                    AddPolygon(polyPoints);

                    SetColors();

                    foreach (SYRITIAVertex vertex in vertexList)
                        vertex.Draw(vertex.IsSelected ? DrawType.Selected : DrawType.Hidden);

                    foreach (SYRITIAEdge edge in edgeList)
                        edge.Draw(customGroundPoly.LockStatus == LockStatus.LockedElevationOnly ? DrawType.Hidden : DrawType.Selected);


                    break;
            }

            // paint it
            Repaint();
        }

        public override void StartDrag(PInputEventArgs e)
        {
            startDragPosition = e.Position;
        }

        public override void StartDrag()
        {

            // for each part that makes up the shape
            foreach(Vertex item in customGroundPoly.Items)
            {
                // Each item's Tag must hold its SYRITIAVertex, or the cast fails.
                SYRITIAVertex node = (SYRITIAVertex)item.Tag;
                node.StartDrag();
            }
        }

        public override void EndDrag(SizeF s)
        {
            // for each part that makes up the shape
            foreach (Vertex item in customGroundPoly.Items)
            {
                SYRITIAVertex node = (SYRITIAVertex)item.Tag;
                // Every vertex moves by the same drag delta before its drag ends.
                node.OffsetBy(s.Width, s.Height);
                node.EndDrag();
            }
        }
        public override void EndDrag()
        {
            // for each part that makes up the shape
            foreach (Vertex item in customGroundPoly.Items)
            {
                SYRITIAVertex node = (SYRITIAVertex)item.Tag;
                node.EndDrag();
            }
        }

        public void Rotate(double heading)
        {
            // calculate the centroid
            SceneryObject.Centroid();


            // for each item in the object
            foreach(SceneryBase item in SceneryObject.Items)
            {
                // get the coordinates of the object based on the distance from the origin
                FSPoint p = FSCoordMath.TerminalCoordinatesByBearingOffset(SceneryObject.Position, item.Position, heading, FSEnvironment.CoordMathMethod);

                // update the items coordinates
                item.Position.Latitude.Decimal = p.Latitude.Decimal;
                item.Position.Longitude.Decimal = p.Longitude.Decimal;
            }
        }

        private SYRITIAColorType getColor()
        {
            // nor Highlt return the default color
            return SYRITIAColorType.SURFACE_ASPHALT;
        }

        public override void SetColors()
        {
            // set the fill color
            Color c = Color.FromArgb(255, 50 + (customGroundPoly.GpLayer * 3), 255 - (customGroundPoly.GpLayer * 3), customGroundPoly.GpLayer * 3);
            SetBrush(c.UpdateTransparency(customGroundPoly.Transparency), G.Night, G.NightDarkenFactor);

            // no pen
            Pen = null;
        }


        public bool EditProperties()
        {
            // create the instance of the GP editor form
            var gpForm = new SYRITIA_GroundPolys.SYRITIA_GroundPolys();

            // subscribe to events in the gp editor form
            gpForm.GP_ConfirmEdit += ConfirmPropertiesEdit;

            // create and draw the gp props form
            gpForm.GP_Create(customGroundPoly.SerializeForGpEdit());

            // remove the event subscription
            gpForm.GP_ConfirmEdit -= ConfirmPropertiesEdit;

            // Returns the flag set by the last ConfirmPropertiesEdit call.
            return edited;

        }

        // this is called when changes to the GP props are confirmed
        void ConfirmPropertiesEdit(int editConfirmed, DataObject saveData)
        {
            // The editor reports 1 for a confirmed edit. Any other value leaves the polygon
            // unchanged.
            edited = editConfirmed == 1;

            if (!edited)
                return;

            // update the gp
            customGroundPoly.DeSerializeFromGpEditor(saveData);
            
            // move the gp to the correct z order
            G.Layers.ChangeLayer(this, 68 - customGroundPoly.GpLayer);
            Draw(DrawType.Selected);
        }

        public void UpdateProperties()
        {
            // create the instance of the GP editor form
            var gpForm = new SYRITIA_GroundPolys.SYRITIA_GroundPolys();

            // subscribe to events in the gp editor form
            gpForm.GP_ConfirmEdit += ConfirmPropertiesEdit;

            // get the drag data
            var dataObject = customGroundPoly.SerializeForGpUpdate();

            // create and draw the gp props form
            gpForm.GP_Create(new DataObject(dataObject));

            // remove the event subscription
            gpForm.GP_ConfirmEdit -= ConfirmPropertiesEdit;
        }

        private PointF[] generatePoly()
        {
            // One point per item, in Items order. An empty polygon gives an empty array.
            PointF[] polyPoints = new PointF[customGroundPoly.Items.Count];

            int count = 0;
            foreach (Vertex vertex in customGroundPoly.Items)
            {
                polyPoints[count] = CoordinateTransforms.CoordinatesToOffsetXY(vertex, FSEnvironment.CoordMathMethod);
                count++;
            }

            return polyPoints;
        }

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



    }
}
