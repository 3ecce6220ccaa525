/*
 * Defines the editor's enumerations for design mode, drawing colors, object lists, edit and drag
 * states, fault kinds, cursors and project loading. None of them is marked as flags. Each member
 * takes the next integer after the one before it, starting at 0, so the first member of each enum
 * is also its default value. Only ListType attaches display text, through DescriptionAttribute,
 * which is why System.ComponentModel is imported.
 */
using System.ComponentModel;

namespace WelnoVex.AirportDesignEditor.Enumerations
{
  public enum SYRITIADesignMode
  {
    Airport,
    Approach
  }

  /// <summary>
  /// Values run from SURFACE_CONCRETE at 0 to FS9_FLATTEN at 57. For example, SURFACE_UNKNOWN is 20
  /// and PARKING_DEFAULT is 21, so inserting a member anywhere but the end shifts every value after
  /// it.
  /// </summary>
  public enum SYRITIAColorType
  {
    SURFACE_CONCRETE = 0,
    SURFACE_GRASS,
    SURFACE_WATER,
    SURFACE_CEMENT,
    SURFACE_ASPHALT,
    SURFACE_CLAY,
    SURFACE_SNOW,
    SURFACE_ICE,
    SURFACE_DIRT,
    SURFACE_CORAL,
    SURFACE_GRAVEL,
    SURFACE_OIL_TREATED,
    SURFACE_STEEL_MATS,
    SURFACE_BITUMINOUS,
    SURFACE_BRICK,
    SURFACE_MACADAM,
    SURFACE_PLANKS,
    SURFACE_SAND,
    SURFACE_SHALE,
    SURFACE_TARMAC,
    SURFACE_UNKNOWN,
    PARKING_DEFAULT,
    PARKING_JETWAY,
    PARKING_FUEL,
    PARKING_VEHICLE,
    LINK_TAXI,
    LINK_RUNWAY,
    LINK_PARKING,
    LINK_PATH,
    LINK_CLOSED,
    LINK_VEHICLE,
    TAXIPOINT_NORMAL,
    TAXIPOINT_HOLD_SHORT,
    TAXIPOINT_ILS_HOLD_SHORT,
    TAXIPOINT_HOLD_SHORT_NO_DRAW,
    TAXIPOINT_ILS_HOLD_SHORT_NO_DRAW,
    TAXISIGN,
    TOWER,
    SYRITIA_SELECTED_ITEM,
    SYRITIA_LOCKED_ITEM,
    SYRITIA_DISPLAY_BACKGROUND,
    AIRPORT_REF_POINT,
    NAVAID_GLIDESLOPE,
    NAVAID_ILS,
    NAVAID_NDB,
    LIBRARY_OBJECT_STOCK,
    LIBRARY_OBJECT_KNOWN,
    WINDSOCK,
    TRIGGER,
    GENERIC_BUILDING,
    EXCLUSION,
    TERRAIN_EXCLUDE,
    TERRAIN_AIRPORT_BACKGROUND,
    TERRAIN_LANDCLASS,
    TERRAIN_WATER,
    LIBRARY_OBJECT_UNKNOWN,
    USER_MODEL,
    FS9_FLATTEN
  }

  /// <summary>
  /// The Description text can differ from the member name, as GpObjects is shown as "GP Objects".
  /// Members are alphabetical through Waypoints, then SceneryBase is 22 and NotSet is 23.
  /// </summary>
  public enum ListType
  {
    [Description("Aprons")]
    Aprons, 
    [Description("Approaches")]
    Approaches, 
    [Description("Comms")]
    Comms, 
    [Description("Exclusions")]
    Exclusions, 
    [Description("GP Objects")]
    GpObjects, 
    [Description("Helpers")]
    Helpers, 
    [Description("Hidden Objects")]
    HiddenObjects, 
    [Description("Images")]
    Images, 
    [Description("Jetways")]
    Jetways, 
    [Description("Models")]
    Models,
    [Description("Navaids")]
    Navaids, 
    [Description("Nearby Airports")]
    NearbyAirports, 
    [Description("Parking")]
    Parking,
    [Description("Runways")]
    Runways, 
    [Description("Scenery Objects")]
    SceneryObjects, 
    [Description("Starts")]
    Starts, 
    [Description("Taxi Designators")]
    TaxiDesignators, 
    [Description("Taxi Links")]
    TaxiLinks, 
    [Description("Taxi Points")]
    TaxiPoints, 
    [Description("Taxi Signs")]
    TaxiSigns, 
    [Description("Terrain Polygons")]
    TerrainPolygons, 
    [Description("Waypoints")]
    Waypoints, 
    [Description("Scenery Base")]
    SceneryBase,
    [Description("NotSet")]
    NotSet
  }

  /// <summary>
  /// None is the last member, so an unassigned ListStatus is Add, not None.
  /// </summary>
  public enum ListStatus
  {
    Add,
    Edit,
    Delete,
    None
  }

  /// <summary>
  /// Holds screen-relative directions, Up to Right at 0 to 3, and compass directions, North to West
  /// at 4 to 7.
  /// </summary>
  public enum SYRITIADirection
  {
    Up,
    Down,
    Left,
    Right,
    North,
    South,
    East,
    West
  }

  public enum SYRITIATaxinameType
  {
    Clear,
    Link,
    Runway
  }

  public enum SYRITIADragStatus
  {
    NotDragging,
    Dragging,
    Rotating
  }

  public enum SYRITIAEdition
  {
    Home,
    Pro
  }

  public enum SYRITIAFaultType
  {
    Orphan_Node,
    Orphan_Parking,
    Link_Overlap,
    Open_Link
  }

  public enum ImportSettingsAndDataStatus
  {
    Success,
    Info,
    Warning,
    Failed
  }
  public enum CustomCursorType
  {
    Pointer,
    AddTaxiLink,
    AddPathLink,
    AddVehicleLink,
    AddRunwayLink,
    AddClosedLink,
    AddGate,
    EdgeLights,
    Apron,
    BoundaryFence,
    BlastFence,
    OnEdge,
    Text,
    AddNormalPoint,
    AddHoldShortPoint,
    AddIlsHoldShortPoint,
    ShapePoly,
    AddPositionMarker,
    ShapeVector,
    CustomGroundPoly,
    CustomGroundLine,
    ExclusionRectangle
  }

  public enum CrossWindUpdateType
  {
    New,
    Update,
    Cancel
  }

  public enum ParkingDrawType
  {
    Solid,
    Hollow,
    Small,
    Hidden
  }

  public enum MisplacedFileActions
  {
    Cancel,
    Delete,
    Rename,
    ReAssign
  }

  /// <summary>
  /// An unassigned ProjectLoadType is NoneLoaded, value 0.
  /// </summary>
  public enum ProjectLoadType
  {
    NoneLoaded,
    NewProject,
    FromStock,
    FromBgl,
    FromXml,
    FromAutosave,
    ExistingProject,
    FromStockData
  }
}
