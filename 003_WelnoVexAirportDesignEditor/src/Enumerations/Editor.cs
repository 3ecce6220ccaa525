namespace WelnoVex.AirportDesignEditor.Enumerations
{
  /// <summary>How a shape draws itself.</summary>
  public enum DrawType
  {
    Normal,
    Selected,
    Hidden,
    Night,
    LinkCheck,
    Locked,
    ColorTaxiwayByName
  }

  /// <summary>The kind of a shape; its name is the key of the shape's layer record.</summary>
  public enum ShapeType
  {
    None,
    Aircraft, Airport, Approach, ApproachElement, Apron, ApronEdge, Beacon, Comment, CustomGroundLine,
    CustomGroundPoly, Dme, Edge, EdgeLights, Effect, ExclusionRectangle, Fence, FuelTrigger,
    GenericBuilding, GlideSlope, Grid, Group, Guide, Handle, HandlePlus, Helipad, HelperShape, Ils, Image,
    Jetway, JunctionMarkings, LibraryObject, Marker, Ndb, Parking, Poly, Position, PositionMarker, Runway,
    SafeMoveArea, ShapePoly, ShapeVector, Start, Tacan, TaxiPathSurface, TaxiPoint, TaxiPointSurface,
    Taxipath, Taxisign, TempVertex, Tower, Vertex, Vor, Waypoint, Windsock
  }

  /// <summary>What a click on the map does.</summary>
  public enum ModeType
  {
    Pointer,
    Measure,
    Lists,
    AddParking,
    AddApron,
    AddFence,
    EdgeLights
  }

  /// <summary>The change an undo step records for a shape.</summary>
  public enum SYRITIAStateType
  {
    Add,
    Update,
    Delete
  }
}

namespace WelnoVex.AirportDesignEditor.Enumerations
{
  /// <summary>What the taxiway designators on the map show.</summary>
  public enum TaxiDesignatorDisplayOption
  {
    Name,
    Designator
  }
}
