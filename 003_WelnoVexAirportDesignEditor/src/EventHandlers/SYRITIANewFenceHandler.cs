/*
 * Turns left-button mouse input into a new fence on the canvas. Each press adds a vertex at the
 * click and joins it to the previous vertex with an edge. The vertex's latitude and longitude come
 * from the canvas position, measured against a reference point and offset. Dragging stretches a
 * rubber-band line from the last press. A double-click with at least two vertices builds the fence
 * shape on the draw layer, attaches the fence to the airport and records the addition with the
 * undo manager. The first press after construction or after a finish starts a fresh fence record,
 * so the blast or boundary guid must be set before then.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Nodes;

using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Types;
using SceneryObject = WelnoVex.Flightsim.Scenery.SceneryObject;
using SceneryElement = WelnoVex.Flightsim.Scenery.SceneryElement;

using WelnoVex.AirportDesignEditor.DrawProperties;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.AirportDesignEditor.UndoRedo;

namespace WelnoVex.AirportDesignEditor.EventHandlers
{
   class SYRITIANewFenceHandler : PDragSequenceEventHandler
   {
      /// <summary>
      /// Rubber-band line from the last press to the mouse; a new one is created on every press.
      /// </summary>
      protected PPath drawLine = new PPath();
      /// <summary>
      /// Position of the last press with the reference offset already subtracted, so it matches the
      /// end point UpdateLine computes.
      /// </summary>
      protected PointF lastPoint;
      protected PointF firstPoint;
      protected PLayer lineLayer;
      protected PLayer drawLayer;
      protected PLayer vertexLayer;
      private SceneryObjectType type;
      private Repositories.ColorSettingsRepository colorSettings;
      private FSPoint refPoint;
      private SYRITIADrawPropertiesBase drawProperties;
      private SceneryObject.Airport airport;
      private SceneryElement.Vertex vertex;
      private SceneryObject.AirportRecord.Fence fence;
      private SYRITIAFence syritiaFence;
      /// <summary>
      /// Canvas handles for the vertices of the fence being drawn, in click order; the newest two
      /// are joined by each new edge.
      /// </summary>
      private List<SYRITIAVertex> handles = new List<SYRITIAVertex>();
      private List<SYRITIAEdge> edges = new List<SYRITIAEdge>();
      private FSLatitude mouseLatitude = new FSLatitude();
      private FSLongitude mouseLongitude = new FSLongitude();
      private PointF referenceOffset;
      /// <summary>
      /// When true, the next press starts a new fence record. It is set by the constructor and
      /// after each finish.
      /// </summary>
      private bool firstFence = true;
      private SYRITIAShapeBase pickedNode = new SYRITIAShapeBase();
      private PPath tempPoly = new PPath();
      private string blastGuid;
      private string boundaryGuid;
      private UndoRedoManager undoRedoManager;
      private StateGroup group;

      public SceneryObject.Airport Airport
      {
         set { airport = value; }
      }

      public string BlastGuid
      {
         get { return blastGuid; }
         set { blastGuid = value; }
      }

      public string BoundaryGuid
      {
         get { return boundaryGuid; }
         set { boundaryGuid = value; }
      }

      public SYRITIADrawPropertiesBase DrawProperties
      {
         set { drawProperties = value; }
      }

      public PointF ReferenceOffset
      {
         set { referenceOffset = value; }
      }

      public FSPoint ReferencePoint
      {
         set { refPoint = value; }
      }
 
      public SYRITIANewFenceHandler() {}

      public SYRITIANewFenceHandler(PLayer lineLayer, PLayer drawLayer, PLayer vertexLayer, SceneryObjectType type, 
                                                     SceneryObject.Airport airport, FSPoint refPoint,    PointF refOffset,
                                                         Repositories.ColorSettingsRepository colorSettings, UndoRedoManager undoRedoManager, StateGroup group)
      {
         this.lineLayer = lineLayer;
         this.lineLayer.AddChild(tempPoly);
         this.drawLayer = drawLayer;
         this.vertexLayer = vertexLayer;
         this.type = type;
         this.airport = airport;
         this.referenceOffset = refOffset;
         this.refPoint = refPoint;
         this.colorSettings = colorSettings;
         this.undoRedoManager = undoRedoManager;
         this.group = group;
         handles.Clear();
         this.edges.Clear();
         this.firstFence = true;
      }

      /// <summary>
      /// The vertex is added before the edge check, so handles.Count already includes the point
      /// just pressed.
      /// </summary>
      public override void OnMouseDown(object sender, PInputEventArgs e)
      {
         addPoint(e);
         lastPoint.X = e.Position.X - referenceOffset.X;
         lastPoint.Y = e.Position.Y - referenceOffset.Y;
         // Earlier rubber-band lines stay on the line layer until finalizeLine clears it.
         drawLine = new PPath();
         drawLine.Pen = new Pen(Brushes.Black, 1f);

         lineLayer.AddChild(drawLine);
         lineLayer.AddChild(tempPoly); //add back on, so it appears on top

         // The edge joins the two newest handles, so it exists only from the second vertex on. The
         // edge is built with the syritiaFence of the previous finished fence, or null before any
         // fence is finished.
         int lastVertexIndex = handles.Count;
         if (handles.Count > 1)
         {
            SYRITIAEdge edge = new SYRITIAEdge(handles[lastVertexIndex - 2], handles[lastVertexIndex - 1], syritiaFence);
            lineLayer.AddChild(edge);
            edge.Draw(DrawType.Normal);
         }
      }

      public override void OnMouseUp(object sender, PInputEventArgs e)
      {
         base.OnMouseUp(sender, e);
      }

      /// <summary>
      /// FenceNoClamp builds a boundary fence with the boundary guid, and any other type builds a
      /// blast fence with the blast guid. new Guid throws if the chosen string is null or not in a
      /// Guid format.
      /// </summary>
      private void startNewLine()
      {
         handles.Clear();
         edges.Clear();
         if (type == SceneryObjectType.FenceNoClamp)
         {
            fence = new SceneryObject.AirportRecord.Fence(SceneryObjectType.FenceNoClamp);
            fence.Profile = new Guid(boundaryGuid);
         }
         else
         {
            fence = new SceneryObject.AirportRecord.Fence(SceneryObjectType.FenceBlast);
            fence.Profile = new Guid(blastGuid);
         }
      }

      /// <summary>
      /// Creates the fence record on the first press of a line. It then adds one vertex to both the
      /// record and the canvas.
      /// </summary>
      private void addPoint(PInputEventArgs e)
      {
         if (firstFence)
         {
            this.startNewLine();
            firstFence = false;
         }

         SYRITIAVertex v;
         if (handles.Count > 0)
         {
            SYRITIAVertex last = handles[handles.Count - 1];
            // A press at exactly the same canvas spot as the last vertex adds nothing, which keeps
            // a repeated click from creating a zero-length segment.
            if (last.Position.X == e.Position.X && last.Position.Y == e.Position.Y)
            {
               return;
            }
         }
         // The vertex is added to the fence record itself; SYRITIAFence later builds its shape
         // from this record's vertex list.
         vertex = (SceneryElement.Vertex)fence.AddItem("Vertex");
         this.updateMouseCoordinates(e);
         vertex.Position.Latitude.Decimal = mouseLatitude.Decimal;
         vertex.Position.Longitude.Decimal = mouseLongitude.Decimal;
         v = new SYRITIAVertex(vertex);
         // The handle keeps the raw canvas position, while its latitude and longitude were derived
         // after subtracting the reference offset.
         v.Position = e.Position;
         handles.Add(v);
         lineLayer.AddChild(v);
         v.Draw(DrawType.Normal);
      }

      /// <summary>
      /// With two or more vertices, this adds the finished fence to the airport and the undo
      /// history. In every case it discards the temporary drawing and arms the next press to start
      /// a new fence.
      /// </summary>
      private void finalizeLine(PInputEventArgs e)
      {
         SDELog.PushMethod("NewFenceHandler", "finalizeLine");
         if (handles.Count > 1)
         {
            syritiaFence = new SYRITIAFence(fence);
            drawLayer.AddChild(syritiaFence);
            syritiaFence.LoadVertexList();
            syritiaFence.Draw(DrawType.Normal);

            // The fence is attached to the airport only after its shape is built and drawn; the
            // add is then recorded as its own undo group. Its position is its vertices' centroid.
            fence.Centroid();
            fence.Parent = (SceneryObject.SceneryBase)airport;
            airport.Items.Add(fence);
            group = new StateGroup();
            group.AddItem(new ObjectState(syritiaFence, SYRITIAStateType.Add));
            undoRedoManager.Do(group);
         }

         // This also removes tempPoly, which OnMouseDown adds back on the next press.
         lineLayer.RemoveAllChildren();
         firstFence = true;
         SDELog.PopMethod();
      }

      /// <summary>
      /// Refreshes the cached latitude and longitude, but the rubber-band line itself is drawn from
      /// canvas positions.
      /// </summary>
      public override void OnMouseDrag(object sender, PInputEventArgs e)
      {
         base.OnMouseDrag(sender, e);
         updateMouseCoordinates(e);

         UpdateLine(e);
      }

      /// <summary>
      /// Replaces the single rubber-band segment with one running from the last press to the
      /// current position, shifted by the reference offset.
      /// </summary>
      protected void UpdateLine(PInputEventArgs e)
      {
         PointF p = e.Position;
         if (p.X != lastPoint.X || p.Y != lastPoint.Y)
         {
            drawLine.Reset();
            drawLine.AddLine(lastPoint.X, lastPoint.Y, p.X - referenceOffset.X, p.Y - referenceOffset.Y);
         }
      }

      public override void OnDoubleClick(object sender, PInputEventArgs e)
      {
         base.OnDoubleClick(sender, e);

         if (handles.Count > 1)
         {
            this.finalizeLine(e);
         }
      }

      /// <summary>
      /// Latitude is computed first because the longitude divisor scales with the cosine of that
      /// new latitude. For example, at 60 degrees the cosine is 0.5, so the same X offset moves
      /// longitude twice as far as at the equator. Moving down the canvas (larger Y) lowers the
      /// latitude.
      /// </summary>
      private void updateMouseCoordinates(PInputEventArgs e)
      {
         PointF globalPoint = e.Position;
         mouseLatitude.Decimal = refPoint.Latitude.Decimal - (globalPoint.Y - referenceOffset.Y)/111130.55555555556;
         mouseLongitude.Decimal = refPoint.Longitude.Decimal +
            (globalPoint.X - referenceOffset.X) / (111319.44444444444 * Math.Cos(FSConvert.DegreesToRadians(mouseLatitude.Decimal)));
      }
      
      /// <summary>
      /// Only left-button mouse events reach this handler, so other buttons neither add vertices
      /// nor finish a fence.
      /// </summary>
      public override bool DoesAcceptEvent(PInputEventArgs e)
      {
         return base.DoesAcceptEvent(e) && e.IsMouseEvent && e.Button == MouseButtons.Left;
      }
   }
}
