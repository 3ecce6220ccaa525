using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Interfaces;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.AirportDesignEditor.UndoRedo;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using TracerX;

namespace WelnoVex.AirportDesignEditor {
  /// <summary>
  /// This class consolidates all the functions that can be applied to a designer node
  /// </summary>
  /// <remarks>
  /// Each object type is considered a node and the tag object contains the SceneryObject.
  /// </remarks>
  public class Shape {
    private SYRITIAShapeBase current = new SYRITIAShapeBase();
    private SYRITIAShapeBase tempNode = new SYRITIAShapeBase();
    private List<Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayName> taxiNameList;
    Logger logger = Logger.GetLogger("ShapeUtilities");

    #region Public Methods

    /// <summary>
    /// The taxiway name list is stored as a reference, not a copy.
    /// </summary>
    public Shape(List<Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayName> taxiNameList) {
      this.taxiNameList = taxiNameList;
    }

    /// <summary>
    /// Edit a scenery object by loading the values into the property grid
    /// </summary>
    /// <param name="pCurrent">SYRITIAShapeBase with tag containing the sceneryObject</param>
    /// <param name="group">Undo Redo group that will hold 
    /// the objectstate so we can undo this operation if necessary</param>
    /// <returns>SYRITIAShapeBase of the edited object</returns>
    public SYRITIAShapeBase Edit(SYRITIAShapeBase pCurrent, ref StateGroup group) {
      /// In this function three types of objects are being evaluated:  Vertices, Shapes like aprons and parking,
      /// taxipaths and taxi points.  Some vertex objects are actually shape objects themselves.
      /// Since we always operate on the current object, here, we just retrieve it from the node that has
      /// been right clicked.
      /// 
      /// Since we clone this node and restore that depending on what we need to do, this function becomes effectively a 
      /// useless efficiency.

      //Take a snapshot of the original node (i.e. select an object and right click -> edit )
      if (pCurrent.ShapeType == ShapeType.Dme
        || pCurrent.ShapeType == ShapeType.GlideSlope) {
        // DME and glideslope shapes are edited through the ILS that owns them, so the parent's
        // shape becomes the current one.
        SceneryBase child = pCurrent.SceneryObject;
        current = (SYRITIAShapeBase)child.Parent.Tag;
      }
      else {
        current = pCurrent;
      }
      ShapeType beforeEditShapeType = pCurrent.ShapeType;
      // Snapshot the state before the update is recorded, so that undo restores the values from
      // before the dialog edits them.
      current.Do(true);
      /// At this point in time pCurrent may have a new shape type i.e. if pCurrent was a vertex
      /// and the user decided to associate a scenery object then we would be morphing the vertex
      /// into a vertex of the new scenery object class i.e. apron, parking, etc.
      group.AddItem(new ObjectState(current, SYRITIAStateType.Update));
      G.PropertyDialog.LoadProperties(current, false);
      G.PropertyDialog.Show();
      pCurrent.Draw(DrawType.Normal);
      if (pCurrent.Items.Count > 0) {
        foreach (SYRITIAShapeBase node in pCurrent.Items) {
          node.Draw(DrawType.Normal);
        }
      }
      return pCurrent;
    }

    /// <summary>
    /// Deletes the selected item from the layer.
    /// </summary>
    /// <param name="deleteNode">The node to be deleted.</param>
    public void DeleteObject(SYRITIAShapeBase deleteNode) {
      // I am getting crashes that I cannot replicate with this code. This 
      // appears to be thrown to often when traversing the scroll bars.  I believe
      // that it is purely a UI thing because the IsDragging boolean is being monitored
      // by the MouseWheel yet I cannot actually find any code that triggers it.
      if (deleteNode == null) { return; }
      if (deleteNode.SceneryObject == null) return;
      // Deletion is ignored while a drag is in progress, so a shape is never removed while it is
      // being moved.
      if (G.DragStatus != SYRITIADragStatus.NotDragging) return;
      try {
        DeleteObjectExtracted(deleteNode);
      }
      catch (System.Exception ex) {
        // Failures are shown to the user and written to the log but not rethrown, so the caller
        // carries on after a failed delete.
        MessageBox.Show("We are sorry but the delete operation failed.  The details are entered in the log.  We " +
                        "are aware of some issues with deleting objects however we are not able to replicate them.  If this problem persists or your project has " +
                        " become  damaged then please consider sending us the log by going to Settings > Options and click the Send Log button.  Please also consider giving us your email address and an explanation so that we may fix the problem.  Thank you.", 
                        "Delete Failed", 
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Warning);
        StringBuilder sb = new StringBuilder();
        sb.AppendLine(deleteNode.ShapeType.ToString() + " delete failed");
        sb.AppendLine(ex.Message);
        sb.AppendLine(ex.StackTrace);
        logger.Warn(sb.ToString());
      }
    }
    #endregion

    #region Private Methods

    private void DeleteObjectExtracted(SYRITIAShapeBase deleteNode) {
      // This check runs only when the vertex itself is selected, before any handle is resolved to
      // its vertex. A true result cancels the whole delete.
      if (deleteNode.ShapeType == ShapeType.Vertex) {
        if (checkMinimumPoints4VertexDelete(deleteNode)) {
          return;
        }
      }
      /// If the user has selected the handle instead of the vertex then get the vertex so we can delete it.
      if (deleteNode.ShapeType == ShapeType.Handle) {
        // When a handle is selected, its parent vertex is deleted instead.
        deleteNode = deleteNode.Parent;
      }

      switch (deleteNode.ShapeType) {

        case ShapeType.Vertex:
          DeleteVertex(deleteNode);
          break;
        case ShapeType.Parking:
          deleteParking(deleteNode);
          break;
        case ShapeType.Taxipath:
          deleteTaxipath(deleteNode);
          break;
        case ShapeType.TaxiPoint:
          deleteTaxipoint1(deleteNode);
          break;
        case ShapeType.Apron:
          deleteApron(deleteNode);
          break;
        case ShapeType.Jetway: {
          deleteNode.Draw(DrawType.Normal);
          SceneryBase p = deleteNode.SceneryObject;
          // The delete state is recorded before the jetway is unlinked from its parking and its
          // parent, so undo captures it while those links still exist.
          G.Group.AddItem(new ObjectState(deleteNode, SYRITIAStateType.Delete));
          Jetway j = (Jetway)p;
          j.Parking.Items.Remove(j);
          p.Parent.RemoveItem(p);
          G.Layers.RemoveShapeFromLayer(deleteNode);
          break;
        }
        case ShapeType.Dme: {
          /// DME shapes are draw on ILS shapes, this means that when it is drawn it inserts its graphic onto
          /// the ils shape node and causes the draw on the ils shape to think that there are items to include.
          /// We set draw to normal in the case that after you delete a DME the ils draw is changed but not
          /// redrawn which caused the obsolete propertyGrid DME object to be returned by the GetNode operation 
          /// if you selected the ILS
          deleteNode.Draw(DrawType.Normal);
          SceneryBase p = deleteNode.SceneryObject;

          Vor ils = (Vor)p.Parent;
          SYRITIAIls node = (SYRITIAIls)ils.Tag;
          // The owning ILS is snapshotted and recorded as an update before its DME is removed.
          // Undo then restores both the DME and the ILS's DmePresent flag.
          node.Do(true);

          G.Group.AddItem(new ObjectState(node, SYRITIAStateType.Update));
          G.Group.AddItem(new ObjectState(deleteNode, SYRITIAStateType.Delete));

          p.Parent.RemoveItem(p);
          G.Layers.RemoveShapeFromLayer(deleteNode);

          // The flag is cleared after removal so that the ILS no longer draws or exports a DME.
          ils.DmePresent = false;

          break;
        }
        case ShapeType.GlideSlope: {
          deleteNode.Draw(DrawType.Normal);
          SceneryBase p = deleteNode.SceneryObject;
          Vor vor = (Vor)p.Parent;

          SYRITIAIls node = (SYRITIAIls)vor.Tag;
          // Same order as for the DME: snapshot the ILS first, then record the glideslope delete,
          // then clear the flag.
          node.Do(true);

          G.Group.AddItem(new ObjectState(node, SYRITIAStateType.Update));
          G.Group.AddItem(new ObjectState(deleteNode, SYRITIAStateType.Delete));

          p.Parent.RemoveItem(p);
          G.Layers.RemoveShapeFromLayer(deleteNode);

          vor.GlideslopePresent = false;

          break;
        }
        case ShapeType.Ils: {
          /// Get the ILSs tacan and add it to the delete queue
          /// Get the ILSs glideslope and add it to the delete queue
          deleteNode.Draw(DrawType.Normal);
          Vor ils = (Vor)deleteNode.SceneryObject;

          G.Group.AddItem(new ObjectState(deleteNode, SYRITIAStateType.Delete));
          // A child counts as deleted only when it exists and is marked present. Its state is
          // recorded before its shape leaves the layer.
          if (ils.Glideslope != null) {
            if (ils.GlideslopePresent) {
              SYRITIAShapeBase gs = (SYRITIAShapeBase)ils.Glideslope.Tag;
              G.Group.AddItem(new ObjectState(gs, SYRITIAStateType.Delete));
              ils.GlideslopePresent = false;
              G.Layers.RemoveShapeFromLayer(gs);
            }
          }
          if (ils.Dme != null) {
            if (ils.DmePresent) {
              var dmeShape = (SYRITIAShapeBase)ils.Dme.Tag;
              G.Group.AddItem(new ObjectState(dmeShape, SYRITIAStateType.Delete));
              ils.DmePresent = false;
              G.Layers.RemoveShapeFromLayer(dmeShape);
            }
          }
        
          ils.Parent.RemoveItem(ils);
          G.Layers.RemoveShapeFromLayer(deleteNode);
          
          // Approaches and their waypoints for this ILS's runway are removed after the ILS itself.
          deleteIlsApproachCode(ils);

          break;
        }
        case ShapeType.Runway: {
          /// Get the Runways center point and add it to the delete queue
          deleteNode.Draw(DrawType.Normal);
          var runway = (Runway) deleteNode.SceneryObject;

          G.Group.AddItem(new ObjectState(deleteNode, SYRITIAStateType.Delete));
          runway.Parent.RemoveItem(runway);
          G.Layers.RemoveShapeFromLayer(deleteNode);
          break;
        }
        case ShapeType.Approach: {
          /// Delete the approach
          SceneryBase sceneryObject = deleteNode.SceneryObject;
          
          G.Group.AddItem(new ObjectState(deleteNode, SYRITIAStateType.Delete));
          sceneryObject.Parent.RemoveItem(sceneryObject);
          break;
        }
        default: {
          // for some reason, sometimes the edge gets selected, calculate the base object to delete
          if (deleteNode.ShapeType == ShapeType.Edge) {
            // When an edge is selected, its parent shape is the object that gets deleted.
            deleteNode = deleteNode.Parent;
          }
          SceneryBase p = deleteNode.SceneryObject;
          // The delete state is recorded before the object is unlinked from its parent, so undo
          // captures it with its parent still set.
          G.Group.AddItem(new ObjectState(deleteNode, SYRITIAStateType.Delete));
          p.Parent.RemoveItem(p);
          G.Layers.RemoveShapeFromLayer(deleteNode);
          break;
        }
      }
    }

    private bool checkMinimumPoints4VertexDelete(SYRITIAShapeBase deleteNode) {
      /// test for the magic 3 in Apron objects and test for the magic 2 in the taxipath objects
      /// this line causes problems in that we are trying to delete objects that have already been deleted.

      SceneryBase sceneryObject = deleteNode.Parent.SceneryObject;
        
        // A parent with no scenery object is treated as a cancel, so nothing is removed.
        if (sceneryObject == null) return true;

        switch (sceneryObject.Type) {
          case SceneryObjectType.Apron:
          case SceneryObjectType.ExclusionZone:
            // The count is tested before removal: three vertices is the least an apron or
            // exclusion zone keeps, and with exactly three the delete is refused.
            if (sceneryObject.Items.Count == 3) {
              MessageBox.Show("You have only three vertices in this object.  Deleting one will delete the " +
                              "object. If you wish to delete the object then please select the " +
                              "object and use Delete on that.  SYRITIA will now cancel the vertex delete.",
                              "Delete Vertex",
                              MessageBoxButtons.OK,
                              MessageBoxIcon.Exclamation);
              return true;
            }
            break;
          case SceneryObjectType.TaxiwayPath:
          case SceneryObjectType.VASIAnimation:
          case SceneryObjectType.WindsockAnimation:
          case SceneryObjectType.ParkingPolygon:
            // These path-like objects need at least two vertices, so with exactly two the delete
            // is refused.
            if (sceneryObject.Items.Count == 2) {
              MessageBox.Show("You have only two vertices in this object.  Deleting one will delete the " +
                              "object. If you wish to delete the object then please select the " +
                              "object and use Delete on that.  SYRITIA will now cancel the vertex delete.",
                              "Delete Vertex",
                              MessageBoxButtons.OK,
                              MessageBoxIcon.Exclamation);
              return true;
            }
            break;
        }
      return false;
    }
    private void deleteIlsApproachCode(Vor ils) {
      Airport airport = (Airport)ils.Parent.Parent;
      List<Approach> approachList = U.GetApproachList(airport);
      int count = approachList.Count;
      if (count == 0) return;
      for (int i = 0; i < count; i++) {
        Approach app = approachList[i];
        string rwyId = string.Empty;
        // Runway numbers below 37 have enum names with one leading character, which is dropped so
        // that only the number remains.
        if ((int)app.RunwayNumber < 37) {
          rwyId = app.RunwayNumber.ToString().Substring(1);
        }
        else {
          rwyId = app.RunwayNumber.ToString();
        }
        switch (app.RunwayDesignator) {
          case RunwayDesignator.None:
            break;
          default:
            // Only the first letter of a designator is appended. The resulting id is compared with
            // the ILS runway id.
            rwyId += app.RunwayDesignator.ToString().Substring(0, 1);
            break;
        }
        if (rwyId == ils.RunwayID) {
          app.Parent.RemoveItem(app);
          // The approach waypoints are found by name. The name is a two-letter prefix, then the
          // ILS runway id, then the first letter of the designator.
          string iafName = "IF" + ils.RunwayID + app.RunwayDesignator.ToString().Substring(0, 1);
          string ffName = "FF" + ils.RunwayID + app.RunwayDesignator.ToString().Substring(0, 1);
          string hName = "HH" + ils.RunwayID + app.RunwayDesignator.ToString().Substring(0, 1);
          int waypointCount = airport.Items.Count;
          // Walks backwards so that RemoveAt does not shift the indices still to be visited.
          for (int y = waypointCount - 1; y >= 0; y--) {
            if (airport.Items[y] is Waypoint) {
              Waypoint waypoint = (Waypoint)airport.Items[y];
              string ident = waypoint.WaypointIdent;
              if (ident == iafName || ident == ffName || ident == hName) {
                SYRITIAWaypoint node = (SYRITIAWaypoint)waypoint.Tag;
                node.Layer.RemoveChild(node);
                airport.Items.RemoveAt(y);
              }
            }
          }
        }
      }
    }

    private static void deleteApron(SYRITIAShapeBase deleteNode) {
      G.Group.AddItem(new ObjectState(deleteNode, SYRITIAStateType.Delete));
      deleteNode.SceneryObject.Parent.RemoveItem(deleteNode.SceneryObject);
      deleteNode.CleanUp();
    }
    private void deleteTaxipath(SYRITIAShapeBase deleteNode) {
      SYRITIATaxipath path = (SYRITIATaxipath)deleteNode;
      SYRITIATaxiPoint start = (SYRITIATaxiPoint)path.StartNode;
      // Both end nodes are snapshotted and recorded as updates before the path is detached, so
      // undo can restore their links to it.
      start.Do(false);
      SYRITIAShapeBase end;
      if (path.EndNode.ShapeType == ShapeType.Parking) {
        end = path.EndNode;
      }
      else {
        end = path.EndNode;
      }
      end.Do(false);
      G.Group.AddItem(new ObjectState(start, SYRITIAStateType.Update));
      G.Group.AddItem(new ObjectState(end, SYRITIAStateType.Update));
      G.Group.AddItem(new ObjectState(path, SYRITIAStateType.Delete));
      int count = path.Items.Count;
      // Child graphics of the path are removed from their layers before the path itself is
      // removed.
      for (int x = 0; x < count; x++) {
        path.Items[x].Layer.RemoveChild(path.Items[x]);
      }
      count = path.StartNode.Items.Count;
      for (int i = 0; i < count; i++) {
        // Only the first reference to this path is removed from the start node.
        if (path.StartNode.Items[i].Equals(path)) {
          path.StartNode.Items.RemoveAt(i);
          path.StartNode.Draw(DrawType.Normal);
          /// Need this to update the radii.  We could limit this eventually to only
          /// the taxipath surface.  This may not have an apron surface as a child
          /// Lets recalcuate
          break;
        }
      }
      // The remaining paths on the start node are redrawn so that their shapes are recalculated
      // without this path.
      foreach (SYRITIAShapeBase node in path.StartNode.Items) {
        node.Draw(DrawType.Normal);
      }
      // The same detach and redraw is done on the end node.
      count = path.EndNode.Items.Count;
      for (int i = 0; i < count; i++) {
        if (path.EndNode.Items[i].Equals(path)) {
          path.EndNode.Items.RemoveAt(i);
          path.EndNode.Draw(DrawType.Normal);
          break;
        }
      }
      foreach (SYRITIAShapeBase node in path.EndNode.Items) {
        node.Draw(DrawType.Normal);
      }
      try {
        SceneryBase
        p = path.SceneryObject;

        p.Parent.RemoveItem(p);
        G.Layers.RemoveShapeFromLayer(path.Surface);
        G.Layers.RemoveShapeFromLayer(deleteNode);
      }
      catch (System.Exception) {
      }

    }
    private void deleteTaxipoint1(SYRITIAShapeBase deleteNode) {
      G.Group.AddItem(new ObjectState(deleteNode, SYRITIAStateType.Delete));
      TaxiwayPoint point = (TaxiwayPoint)deleteNode.SceneryObject;
      SYRITIATaxiPoint shape = (SYRITIATaxiPoint)deleteNode;
      G.Layers.RemoveShapeFromLayer(shape);
      G.Layers.RemoveShapeFromLayer(shape.Surface);
      point.Parent.RemoveItem(point);

      // Each deleteTaxipath call removes the path from this point's Items, so the list shrinks on
      // every pass and the loop ends once every attached path is deleted. The point's own delete
      // state is recorded first, so undo restores the point before its paths.
      while (deleteNode.Items.Count > 0) {
        SYRITIATaxipath path = (SYRITIATaxipath)deleteNode.Items[0];
        deleteTaxipath(path);
      }
    }
    private void deleteParking(SYRITIAShapeBase deleteNode) {
      G.Group.AddItem(new ObjectState(deleteNode, SYRITIAStateType.Delete));
      TaxiwayParking point = (TaxiwayParking)deleteNode.SceneryObject;
      G.Layers.RemoveShapeFromLayer(deleteNode);
      point.Parent.RemoveItem(point);
      // Same as for taxi points: attached paths are deleted one by one until none remain.
      while (deleteNode.Items.Count > 0) {
        SYRITIATaxipath path = (SYRITIATaxipath)deleteNode.Items[0];
        deleteTaxipath(path);
      }
    }
    private void DeleteVertex(SYRITIAShapeBase deleteNode) {
      // The owning shape is snapshotted and recorded as an update, because the vertex delete
      // changes the parent's vertex list rather than removing a standalone object.
      deleteNode.Parent.Do(true);
      G.Group.AddItem(new ObjectState(deleteNode.Parent, SYRITIAStateType.Update));
      var vertex = (SYRITIAVertex)deleteNode;
      var deselectedNode = (IVertexBasedShape)deleteNode.Parent;
      // The shape returned by the parent's DeleteVertex is kept in tempNode.
      tempNode = deselectedNode.DeleteVertex(vertex);
    }
    #endregion
  }
}
