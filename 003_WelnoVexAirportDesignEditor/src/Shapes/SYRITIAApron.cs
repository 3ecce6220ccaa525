/*
 * Wraps an apron record in an editable filled polygon on the Piccolo canvas, building one
 * SYRITIAVertex per record vertex and one SYRITIAEdge between each neighbouring pair, with a
 * closing edge from the last back to the first. The constructor links record and shape, then
 * LoadVertexList builds the vertex and edge shapes. Each insert, delete, undo or redo changes the
 * record's items first, then rebuilds both lists from the record with LoadVertexList and redraws.
 * Draw resets the children and fills the polygon computed from the record's vertex coordinates, in
 * hidden, normal or selected style. Hovering adds a temporary outline edge that leaving or
 * selecting removes, and drags and undo/redo are passed on to the vertices, edges and record.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Nodes;

using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Interfaces;

using WelnoVex.Flightsim;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

using WelnoVex.General;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIAApron : SYRITIAShapeBase, IVertexBasedShape
    {
        //this is the underlying data object being displayed
        private readonly AirportRecord.Apron apron;

        private readonly FSLatitude mouseLatitude = new FSLatitude();
        private readonly FSLongitude mouseLongitude = new FSLongitude();

        //the edge and vertex lists exist to help manipulate the appearance and editing of the apron.
        private List<SYRITIAEdge> edgeList = new List<SYRITIAEdge>();
        private List<PointF> points = new List<PointF>();

        //we need to know which is the "next" index number to use so we can have a unique index for each edge.
        private int nextEdgeIndex;

        //keep the chain of  states for undo/redo
        private SYRITIAApron currentState;

        private DrawType currentDrawType;
        private DrawType lastDrawType;

        //this is the "currently" selected edge, drawn when the mouse is over the object
        private SYRITIAApronEdge apronEdge;

        /// <summary>
        /// Set by Draw from the draw type; OnMouseLeave redraws in Normal style only when the last
        /// Draw was not Hidden.
        /// </summary>
        private bool hidden;

        /// <summary>
        /// One entry per record vertex, in record order, with Index equal to its position;
        /// LoadVertexList clears and rebuilds it, so references to old entries do not survive an
        /// edit.
        /// </summary>
        private List<SYRITIAVertex> vertexList = new List<SYRITIAVertex>();

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public SYRITIAApron()
        {
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public SYRITIAApron(AirportRecord.Apron pApron)
        {
            // The base class reaches the record through sceneryObject (for example
            // SceneryObject.Centroid and LockStatus), so both fields point at the same apron.
            sceneryObject = pApron;
            apron = pApron;

            displayName = apron.Name;
            // Tag points the record back at this shape; StartDrag and EndDrag rely on the same
            // link on each vertex record to reach its SYRITIAVertex.
            apron.Tag = this;

            initialize();
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        private void initialize()
        {
            // Stays false until the first Draw call.
            drawn = false;

            IsDraggable = true;

            shapeType = ShapeType.Apron;
            LoadVertexList();

            // Pen and brush start empty; SetColors supplies the fill when the shape is drawn in
            // Normal or Selected style.
            Pen = null;
            Brush = null;

            // A transparency of exactly 0 counts as unset and is replaced by the default for the
            // apron's surface; any other value is kept.
            if (apron.Transparency == 0) apron.Transparency = SYRITIAShapeHelper.GetTransparencyFromSurface(apron.Surface);

            G.Layers.AssignLayer(this);
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void Do(bool cascade)
        {
            // Children are told with cascade false, and the record with cascade true, before the
            // current state goes onto the undo stack.
            foreach (var t in edgeList) t.Do(false);
            foreach (var t in vertexList) t.Do(false);

            apron.Do(true);

            SaveState();
            undoStack.Push(currentState);
            // A new action starts a new branch of history, so any pending redo steps are dropped.
            redoStack.Clear();
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void Undo(bool cascade)
        {
            // With nothing to undo, neither the children nor the record are touched.
            if (undoStack.Count <= 0) return;

            foreach (var t in edgeList) t.Undo(false);
            foreach (var t in vertexList) t.Undo(false);

            apron.Undo(true);

            SaveState();
            redoStack.Push(currentState);
            currentState = (SYRITIAApron) undoStack.Pop();

            RestoreState();
            // The record's items may have changed during the undo, so the vertex and edge shapes
            // are rebuilt from it.
            LoadVertexList();
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void Redo(bool cascade)
        {
            // With nothing to redo, the call returns before anything changes.
            if (redoStack.Count <= 0) return;

            foreach (var t in edgeList) t.Redo(false);
            foreach (var t in vertexList) t.Redo(false);

            apron.Redo(true);

            SaveState();
            undoStack.Push(currentState);

            currentState = (SYRITIAApron) redoStack.Pop();
            RestoreState();

            // Rebuilds the vertex and edge shapes from the record as it stands after the redo.
            LoadVertexList();
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void SaveState()
        {
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void RestoreState()
        {
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override string Name()
        {
            // Lines are separated by \r\n so the label can be shown on several lines; ShortName
            // flattens it to one.
            var name = "Apron\r\nSurface: " + FSFormat.PascalCase(apron.Surface.ToString());

            if (FSEnvironment.AirportIsSloped)
            {
                // Altitude uses two decimals plus the first letter of the unit name; for example
                // 12.5 with a unit name starting with M gives 12.50M.
                name += "\r\nAlt: " + apron.Altitude.ToString("0.00") + DefinedUnits.Altitude.ToString().Substring(0, 1);
                name += "\r\nFlatten: " + apron.Flatten;
                name += "\r\nSurfQuery: " + apron.SurfaceQuery;
            }

            return name;
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override string ShortName()
        {
            // Same text as Name, with each line break turned into a space.
            return Name().Replace("\r\n", " ");
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void OnMouseEnter(PInputEventArgs e)
        {
            try
            {
                // Hover outlines are skipped only when settings exist and ShowAreaOutlines is
                // false; without settings the default of true applies.
                if (G.Settings != null)
                {
                    if (!G.Settings.GetValue("GENERAL", "ShowAreaOutlines", true))
                        return;
                }
                //dfinitely don't want to innteract with the shape while it's selected.
                if (selected) return;

                // The temporary outline uses the surface colour, darkened at night, and lives
                // until OnMouseLeave or a selected Draw removes it.
                apronEdge = new SYRITIAApronEdge(this, DrawColor);
                apronEdge.Draw(DrawType.Normal);

                base.OnMouseEnter(e);
            }
            catch (Exception ex)
            {
            }
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void OnMouseLeave(PInputEventArgs e)
        {
            try
            {
                //dfinitely don't want to innteract with the shape while it's selected.
                if (selected) return;

                //this removes the MouseOver edge if selected
                G.Layers.RemoveShapeFromLayer(apronEdge);
                apronEdge = null;

                // An apron last drawn Hidden stays hidden after the mouse leaves.
                if (!hidden) Draw(DrawType.Normal);

                base.OnMouseLeave(e);
            }
            catch (Exception ex)
            {
            }
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        //
		// Whenever a shape is selected and drawn, all of its associated vertexes and edges need to be updated.
		// This method loads the vertex list and creates/loads all of the associated edges.
        //
        public void LoadVertexList()
        {
            // Old vertex and edge nodes are taken off their layers before the lists are cleared,
            // so no stale handles stay on the canvas.
            foreach (var vertex in vertexList)
                G.Layers.RemoveShapeFromLayer(vertex);

            vertexList.Clear();

            foreach (var edge in edgeList)
                G.Layers.RemoveShapeFromLayer(edge);

            edgeList.Clear();

            // Edge indexes start again from 0 on every rebuild.
            nextEdgeIndex = 0;
            var numberOfVertices = apron.Items.Count;
            // With fewer than three vertices the lists stay empty and no handles or edges exist.
            if (numberOfVertices < 3) return;

            for (var i = 0; i < numberOfVertices; i++)
            {
                // The shape and its record vertex get the same Index, so both follow record order
                // after inserts and deletes.
                var vertex = new SYRITIAVertex((Flightsim.Scenery.SceneryElement.Vertex) apron.Items[i]) { Index = i };
                var sceneryVertex = (Flightsim.Scenery.SceneryElement.Vertex) vertex.SceneryObject;
                sceneryVertex.Index = i;

                // Vertex handles start out hidden; doDrawing shows them only in Selected style.
                vertex.Draw(DrawType.Hidden);
                vertexList.Add(vertex);
                vertex.Parent = this;

                //create the edge
                if (i <= 0) continue;

                // Each vertex's Items receives the edges touching it. For four vertices the edges
                // are 0:(0,1), 1:(1,2) and 2:(2,3) here, then 3:(3,0) as the closing edge below.
                var edge = new SYRITIAEdge(vertexList[i - 1], VertexList[i], this) { Parent = this, Index = nextEdgeIndex };
                nextEdgeIndex++;
                edgeList.Add(edge);
                vertexList[i - 1].Items.Add(edge);
                vertexList[i].Items.Add(edge);
            }

            //close the polygon
            if (numberOfVertices > 1)
            {
                // The closing edge joins the last vertex to the first, takes the next free index,
                // and gives each vertex its second edge.
                var edge = new SYRITIAEdge(vertexList[numberOfVertices - 1], vertexList[0], this);
                edge.Parent = this;
                edge.Index = nextEdgeIndex;
                nextEdgeIndex++;
                edgeList.Add(edge);
                vertexList[numberOfVertices - 1].Items.Add(edge);
                vertexList[0].Items.Add(edge);
            }

            // Vertex nodes go onto their layers only after all edges exist.
            foreach (var v in vertexList) v.Layer.AddChild(v);
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public void InsertVertex(SYRITIAEdge edge, PInputEventArgs e)
        {
            // The new record vertex goes in at the edge's EndIndex, which shifts the vertices
            // after it up by one.
            var vertex = (Flightsim.Scenery.SceneryElement.Vertex) apron.InsertItem("Vertex", edge.EndIndex);
            vertex.Position = edge.InLineInsertedVertex(U.GetCurrentMouseCoordinates(e));
            // The new vertex takes the apron's lock status.
            vertex.LockStatus = apron.LockStatus;

            // Rebuilding renumbers every vertex and edge to take in the inserted vertex.
            LoadVertexList();

            Draw(DrawType.Selected);
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public SYRITIAShapeBase DeleteVertex(SYRITIAVertex syritiaVertex)
        {
            // An apron needs at least three vertices, so deleting one of three removes the whole
            // apron from its parent record and from the canvas.
            if (vertexList.Count == 3)
            {
                //because the apron has to have a minimum of 3 vertices
                apron.Parent.RemoveItem(apron);
                Layer.RemoveChild(this);

                foreach (var v in vertexList)
                    G.Layers.RemoveShapeFromLayer(v);

                vertexList.Clear();

                foreach (var e in edgeList)
                    G.Layers.RemoveShapeFromLayer(e);

                edgeList.Clear();

                // A null return tells the caller that the shape no longer exists.
                return null;
            }

            var vertex = (Flightsim.Scenery.SceneryElement.Vertex) syritiaVertex.SceneryObject;
            // The vertex is removed from the record first, because LoadVertexList rebuilds the
            // lists from the record.
            apron.RemoveItem(vertex);

            G.Layers.RemoveShapeFromLayer(syritiaVertex);
            vertexList.Remove(syritiaVertex);

            LoadVertexList();

            Draw(DrawType.Selected);

            // Returning the shape tells the caller it survived the deletion.
            return this;
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void Draw(DrawType drawType)
        {
            //need to pass this along to make sure all children are properly drawn
            base.Draw(drawType);

            // Polygon points come from GeneratePoly as positions computed from coordinates, so any
            // leftover node offset is cleared first.
            OffsetX = 0;
            OffsetY = 0;

            //need to remove the children (as there may have been changes to re-render the shape)
            foreach (var v in vertexList)
            {
                // Each child is reset and emptied so that doDrawing can render it fresh.
                v.Reset();
                v.RemoveAllChildren();
            }

            foreach (var e in edgeList)
            {
                e.Reset();
                e.RemoveAllChildren();
            }

            drawn = true;
            hidden = drawType == DrawType.Hidden;

            doDrawing(drawType);
            // Selected is set after doDrawing, so during drawing it still holds the state from the
            // previous Draw.
            selected = drawType == DrawType.Selected;
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void StartDrag(PInputEventArgs e)
        {
            //remember the point at which the drag started
            startDragPosition = e.Position;
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void StartDrag()
        {
            // Each record vertex's SYRITIAVertex, reached through Tag, gets its own start-of-drag
            // call.
            foreach (Flightsim.Scenery.SceneryElement.Vertex v in apron.Items)
            {
                // Each record vertex is expected to carry its SYRITIAVertex in Tag, set when the shape
                // was built; a vertex without one would fail the cast.
                var av = (SYRITIAVertex) v.Tag;
                av.StartDrag();
            }
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void EndDrag(SizeF s)
        {
            foreach (Flightsim.Scenery.SceneryElement.Vertex v in apron.Items)
            {
                //move the entire thing by the offset of the drag operation
                var av = (SYRITIAVertex) v.Tag;
                // Every vertex moves by the same drag size, which shifts the whole polygon without
                // changing its shape.
                av.OffsetBy(s.Width, s.Height);
                av.EndDrag();
            }
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void EndDrag()
        {
            foreach (Flightsim.Scenery.SceneryElement.Vertex v in apron.Items)
            {
                var av = (SYRITIAVertex) v.Tag;
                av.EndDrag();
            }
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public void DisplayAltitude()
        {
            // The altitude label uses one decimal place plus the first letter of the unit name.
            var text = new PText(apron.Altitude.ToString("0.0") + DefinedUnits.Altitude.ToString().Substring(0, 1));
            text.Brush = Brushes.Black;
            text.Font = G.AltitudeFont;
            text.TextBrush = Brushes.Yellow;

            // The label is moved to the screen position of the record's centroid.
            var offset = CoordinateTransforms.CoordinatesToOffsetXY(SceneryObject.Centroid(), CoordMathMethod.KM_PER_DEGREE);
            text.TranslateBy(offset.X, offset.Y);
            AddChild(text);
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public void Rotate(double heading)
        {
            SceneryObject.Centroid();

            foreach (Flightsim.Scenery.SceneryObject.SceneryBase d in SceneryObject.Items)
            {
                // Each item's new position is computed from the record's Position, the item's
                // position and the heading, then written back into its latitude and longitude.
                FSPoint t = FSCoordMath.TerminalCoordinatesByBearingOffset(SceneryObject.Position, d.Position, heading, FSEnvironment.CoordMathMethod);
                d.Position.Latitude.Decimal = t.Latitude.Decimal;
                d.Position.Longitude.Decimal = t.Longitude.Decimal;
            }
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        //
		// This is the method that handles drawing the apron. There are three states:
		//      - a "hidden" state that exists only to calculate the bounds of the object
		//      - a "selected" state that says the object has been selected and will subsequently be edited
		//      - a "normal" state, where the apron is just drawn.
        //
        private void doDrawing(DrawType drawType)
        {
            // With an empty polygon (no record or no vertices) nothing is drawn and no repaint
            // happens.
            var poly = GeneratePoly();
            if (poly.Length == 0) return;

            switch (drawType)
            {
                case DrawType.Hidden:

                    break;

                case DrawType.Normal:

                    // In Normal style, fewer than two items returns without filling or repainting.
                    if (apron.Items.Count < 2) return;

                    SetColors();

                    AddPolygon(poly);

                    // In Normal style only the fill shows, and vertex and edge handles stay
                    // hidden.
                    foreach (var v in vertexList) v.Draw(DrawType.Hidden);
                    foreach (var e in edgeList) e.Draw(DrawType.Hidden);

                    // The altitude label appears only for sloped airports when slope altitudes are
                    // switched on.
                    if (FSEnvironment.AirportIsSloped && G.ShowSlopeAltitudes) DisplayAltitude();

                    break;

                case DrawType.Selected:

                    // Selecting removes the hover outline, so it does not overlap the selection
                    // drawing.
                    if (apronEdge != null)
                    {
                        G.Layers.RemoveShapeFromLayer(apronEdge);
                        apronEdge = null;
                    }

                    SetColors();

                    AddPolygon(poly);
                    // Vertices show as Selected or Normal according to their own flag; edges use
                    // Normal style when the apron is unlocked and Selected style when it is
                    // locked.
                    foreach (var v in vertexList) v.Draw(v.IsSelected ? DrawType.Selected : DrawType.Normal);
                    foreach (var e in edgeList) e.Draw(apron.LockStatus == LockStatus.Unlocked ?
                        DrawType.Normal : DrawType.Selected);

                    break;
            }

            //causes an immediate refresh of the drawing space
            Repaint();
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        private PointF[] GeneratePoly()
        {
            // Both a missing record and an empty item list give an empty array, which makes
            // doDrawing stop early.
            if (apron == null) return new PointF[0];
            if (apron.Items.Count == 0) return new PointF[0];

            SceneryObject.Centroid();
            // One point per record item, in item order, each converted with the environment's
            // coordinate method.
            var rawPoints = new PointF[apron.Items.Count];

            var i = 0;

            foreach (Flightsim.Scenery.SceneryElement.Vertex v in apron.Items)
            {
                rawPoints[i] = CoordinateTransforms.CoordinatesToOffsetXY(v, FSEnvironment.CoordMathMethod);
                i++;
            }

            return rawPoints;
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void SetColors()
        {
            // The fill is the surface colour with the apron's transparency, darkened at night, and
            // no outline pen is used.
            SetBrush(SYRITIAShapeHelper.SurfaceColor(apron.Surface).UpdateTransparency(apron.Transparency), G.Night, G.NightDarkenFactor);
            Pen = null;
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public List<SYRITIAEdge> EdgeList
        {
            get { return edgeList; }
            set { edgeList = value; }
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public List<SYRITIAVertex> VertexList
        {
            get { return vertexList; }
            set { vertexList = value; }
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public Color DrawColor
        {
            get
            {
                var color = SYRITIAShapeHelper.SurfaceColor(apron.Surface);
                // At night the surface colour is darkened by the shared darken factor, matching
                // the fill from SetColors.
                return G.Night ? ControlPaint.Dark(color, G.NightDarkenFactor) : color;
            }
        }
    }
}
