/*
 * Wraps a scenery library object as a draggable editor shape. The shape draws either a plain
 * bounding rectangle or, when detailed footprints are on and the footprint has polygons, the
 * footprint polygons. The constructor links the scenery object and this shape both ways through
 * Tag. Initialize then loads record data from the scenery items and fetches the footprint keyed by
 * the object's GUID. Draw reverses the previous offset and rotation, rebuilds the geometry through
 * DoDrawing, then reapplies the offset and the object's heading. Do, Undo and Redo forward to the
 * scenery object and move state values between the inherited undo and redo stacks.
 */
using System;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using WelnoVex.General.Enums;

using UMD.HCIL.Piccolo;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIALibraryObject : SYRITIAShapeBase
    {
        #region Fields
        /// <summary>
        /// Value swapped between the inherited undo and redo stacks by Do, Undo and Redo.
        /// </summary>
        private SYRITIALibraryObject currentState;
        /// <summary>
        /// LoadObjectData replaces this with the last LibraryObject item found among the scenery
        /// items, or with a fresh empty one when no items of that type exist.
        /// </summary>
        private LibraryObject libraryObject = new LibraryObject();
        /// <summary>
        /// Same instance as the inherited sceneryObject; it is read for heading, user lock and
        /// display text, and it receives Do, Undo and Redo.
        /// </summary>
        private SceneryObject mainObject;
        /// <summary>
        /// Record looked up by GUID; its size, bounds, facing and type drive the drawing and
        /// coloring.
        /// </summary>
        private FSLibraryObjectRecord libraryObjectRecord = new FSLibraryObjectRecord();
        private Guid guid;
        /// <summary>
        /// Fallback size and bounds of 30 by 30 centered on the origin, overwritten whenever a
        /// record is present.
        /// </summary>
        private float xSize = 30;
        private float ySize = 30;
        private float xMin = -15;
        private float yMin = -15;
        private float xMax = 15;
        private float yMax = 15;
        private float area;
        /// <summary>
        /// Set through GuidChanged; while true, each Draw reloads object data after the geometry is
        /// rebuilt.
        /// </summary>
        private bool guidChanged;
        /// <summary>
        /// Result of the last DoDrawing check: true when footprint polygons were used instead of
        /// the rectangle.
        /// </summary>
        private bool drawComplex;

        /// <summary>
        /// Polygon footprint fetched by the library object's GUID; a null or empty footprint makes
        /// drawing fall back to the rectangle.
        /// </summary>
        private FSModelFootprint modelFootprint;

        #endregion Fields

        #region Constructors

        /// <summary>
        /// Links no scenery object, so LoadObjectData and drawing, which read sceneryObject, need
        /// the other constructor.
        /// </summary>
        public SYRITIALibraryObject()
        {
        }

        /// <summary>
        /// Both sceneryObject and mainObject refer to the same instance, and Tag lets the scenery
        /// side reach this shape.
        /// </summary>
        public SYRITIALibraryObject(SceneryObject pLibraryObject)
        {
            sceneryObject = pLibraryObject;
            mainObject    = pLibraryObject;
            displayName            = pLibraryObject.Name;
            pLibraryObject.Tag = this;
            // Must run after sceneryObject is set, because LoadObjectData reads its Items.
            Initialize();
        }

        #endregion Constructors

        #region Methods

        #region Public Methods

        /// <summary>
        /// LoadObjectData must come before the footprint lookup, since the lookup uses the GUID of
        /// the libraryObject that LoadObjectData fills.
        /// </summary>
        private void Initialize()
        {
            drawn = false;
            IsDraggable = true;
            hasDrawProperties = true;
            shapeType = ShapeType.LibraryObject;
            LoadObjectData();
            G.Layers.AssignLayer(this);
            modelFootprint = ModelFootprintDatabaseManager.Get(libraryObject.GUID);
        }

        /// <summary>
        /// Applies the change on the scenery object first, then pushes the state and clears redo,
        /// so any new action discards the redo history.
        /// </summary>
        public override void Do(bool cascade)
        {
            mainObject.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        /// <summary>
        /// No-op on an empty undo stack; otherwise it reverts the scenery object, moves the current
        /// value to redo and takes the popped one.
        /// </summary>
        public override void Undo(bool cascade)
        {
            if (undoStack.Count > 0)
            {
                mainObject.Undo(true);
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIALibraryObject)undoStack.Pop();
                RestoreState();
            }
        }

        /// <summary>
        /// Mirror of Undo: no-op on an empty redo stack, otherwise the current value moves back
        /// onto the undo stack.
        /// </summary>
        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                mainObject.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIALibraryObject)redoStack.Pop();
                RestoreState();
            }
        }

        public override void SaveState()
        {
        }

        public override void RestoreState()
        {
        }

        /// <summary>
        /// Scans the scenery items for LibraryObject entries. When there are several, the last one
        /// wins and its GUID record is fetched. Null items and other types are skipped. If Items is
        /// null, or a matched item carries the all-zero GUID, the method returns before any record
        /// fields are copied. Otherwise it copies category, size, name and facing, then sets the
        /// lock status and compile flag by record type.
        /// </summary>
        public void LoadObjectData()
        {
            if (sceneryObject.Items == null) 
				return;

            // Starts from a fresh object, so an item list without library objects does not reuse
            // the previous one.
            libraryObject = new LibraryObject();

            foreach (SceneryBase sceneryBase in sceneryObject.Items)
            {
                if (sceneryBase == null || 
					sceneryBase.Type != SceneryObjectType.LibraryObject)
                {
                    continue;
                }

                libraryObject = (LibraryObject) sceneryBase;
                if (libraryObject.GUID == new Guid("00000000-0000-0000-0000-000000000000")) 
					return;

                libraryObjectRecord = U.GetLibraryObjectRecord(libraryObject.GUID);
            }

            libraryObject.Category         = libraryObjectRecord.Category;
            libraryObject.Width            = libraryObjectRecord.X;
            libraryObject.Length           = libraryObjectRecord.Y;
            libraryObject.Name             = libraryObjectRecord.Name;
            libraryObject.Facing           = libraryObjectRecord.Facing;
            // Any type other than UnknownLibrary counts as known.
            libraryObject.IsKnownLibraryObject = libraryObjectRecord.LibraryObjectType != LibraryObjectType.UnknownLibrary;

            switch (libraryObjectRecord.LibraryObjectType)
            {
                case LibraryObjectType.KnownLibrary:
                case LibraryObjectType.StockObject:
                case LibraryObjectType.UserModel:
                {
					sceneryObject.LockStatus      = mainObject.UserLocked ? LockStatus.Locked : LockStatus.Unlocked;
                    sceneryObject.SkipCompile     = false;
                    break;
                }
                case LibraryObjectType.UnknownLibrary:
                {
					sceneryObject.LockStatus      = mainObject.UserLocked ? LockStatus.Locked : LockStatus.Unlocked;
                    // Unknown library objects compile only when the project setting is exactly
                    // Checked; Unchecked or Indeterminate skips them.
                    sceneryObject.SkipCompile     = G.CurrentProjectSettings.CompileUnknownLibraryObjects != CheckState.True;
                    break;
                }
            }
        }

        /// <summary>
        /// Builds multi-line display text with CRLF breaks: kind, record name and library file,
        /// shown-at complexity, heading and stock flag. The heading uses the 000.0 pattern, so 45
        /// shows as 045.0.
        /// </summary>
        public override string Name()
        {
            string s = libraryObjectRecord.LibraryObjectType == LibraryObjectType.UserModel ? "User Model" : "LibraryObject";
            if (libraryObjectRecord == null)
                s += "\r\n" + guid.ToString();
            else
            {
                s += "\r\nName: " + libraryObjectRecord.Name;
                s += "\r\nFile: " + libraryObjectRecord.Library;
            }
            s += "\r\nShows At: " + mainObject.ImageComplexity;
            s += "\r\nHeading:  " + mainObject.Heading.ToString("000.0");
            s += "\r\nIs Stock: " + mainObject.IsStock;
            return s;
        }

        /// <summary>
        /// Prefix plus the record name, or the GUID text when there is no record.
        /// </summary>
        public override string ShortName()
        {
            string s = "LibraryObject ";
            if (libraryObjectRecord == null)
                s += guid.ToString();
            else
                s += libraryObjectRecord.Name;
            return s;
        }

        /// <summary>
        /// Undoes the last offset and rotation before rebuilding, so transforms do not pile up
        /// across redraws. Example: drawn at heading 90 and now at 120, it rotates by -90, redraws,
        /// then rotates by 120 and stores 120 for the next call.
        /// </summary>
        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);

            if (drawn)
            {
                RotateBy(-currentHeading);
                ReverseOffset();
            }
   			DoDrawing(drawType);
            if (guidChanged) 
				LoadObjectData();

            drawn = true;
            SetOffset();
            RotateBy((float)mainObject.Heading);
            currentHeading = (float)mainObject.Heading;
            InvalidatePaint();
        }

        /// <summary>
        /// Rectangles are always used while detailed footprints are globally off; otherwise
        /// polygons are used only when a footprint exists with at least one polygon.
        /// </summary>
        private void DoDrawing(DrawType drawType)
        {
            if (!FSGlobal.DrawDetailedFootprints) //if we just want the simple shapes
            {
                DrawSimple(drawType);
                return;
            }

            drawComplex = modelFootprint != null && modelFootprint.PolyList.Length > 0;
            if (drawComplex)
                DrawComplex(drawType);
            else
                DrawSimple(drawType);
        }

        /// <summary>
        /// Computes size and bounds the same way as DrawSimple. It then adds the first footprint
        /// polygon, scaled by the object's scale, as this shape's geometry and adds each further
        /// polygon as a child shape. The inside radius is capped at 1.5 here, against 0.5 in
        /// DrawSimple.
        /// </summary>
        private void DrawComplex(DrawType drawType)
        {
            //This draws complex polygon models if they are available.
            LoadObjectData();
            if (libraryObjectRecord != null) //if it is a known type and we have the dimensions
            {
                // Record sizes are multiplied by the object scale and, under meter units, divided
                // by 3.28084; for example, 32.8084 at scale 1 becomes 10. The bounds below get no
                // such division.
                ySize = (float)(libraryObjectRecord.Y * libraryObject.Scale);
                xSize = (float)(libraryObjectRecord.X * libraryObject.Scale);
                if (DefinedUnits.Dimension == DimensionUnits.Meters)
                {
                    xSize /= 3.28084f;
                    ySize /= 3.28084f;
                }
                // Y bounds are negated, so a YMin of 4 at scale 2 gives yMin -8.
                xMin  = (float)(libraryObjectRecord.XMin * libraryObject.Scale);
                xMax  = (float)(libraryObjectRecord.XMax * libraryObject.Scale);
                yMin  = (float)(-(libraryObjectRecord.YMin * libraryObject.Scale));
                yMax  = (float)(-(libraryObjectRecord.YMax * libraryObject.Scale));
            }

            // Equal bounds give a zero-height range, so it is rebuilt around the origin from the
            // size; a ySize of 20 gives -10 to 10.
            if (yMin == yMax)
            {
                yMin = -ySize / 2;
                yMax =  ySize / 2;
            }

            if (xMin == xMax)
            {
                xMin    = -xSize / 2;
                xMax    =  xSize / 2;
            }

            // Half the smaller side, capped at 1.5: 10 by 2 gives 1, and 10 by 6 gives 1.5 instead
            // of 3.
            float insideRadius = xSize / 2f;
            if (xSize > ySize) 
				insideRadius = ySize / 2f;
            if (insideRadius > 1.5f) 
				insideRadius = 1.5f;

            switch (drawType)
            {
                case DrawType.Hidden:
                {
                    break;
                }
                case DrawType.Normal:
                {
                    ChildrenPickable = true;
                    // Index 0 exists because DoDrawing only chooses this path when PolyList has
                    // entries.
                    AddPolygon(modelFootprint.PolyList[0].PointFList((float)libraryObject.Scale));
                    SetColors();
                    if (modelFootprint.PolyList.Length > 1)
                    {
                        for (int i = 1; i < modelFootprint.PolyList.Length; i++)
                        {
                            // Extra polygons become child shapes that copy the brush and pen
                            // SetColors has just set.
                            SYRITIAPoly p = new SYRITIAPoly(layer, this, libraryObject, modelFootprint.PolyList[i]) {Brush = Brush, Pen = Pen};
						    AddChild(p);
                            p.Draw(DrawType.Normal);
                        }
                    }

                    if (IsSmallObject && G.ShowSmallObjectHalos)
                    {
                        float diam = G.LibraryObjectDrawProperties.HaloDiameter;
                        AddEllipse(-diam / 2, -diam / 2, diam, diam);
                    }
                    // Zero sizes become 5 after the geometry is added, so they only affect later
                    // reads of these fields.
                    if (xSize == 0) xSize = 5;
                    if (ySize == 0) ySize = 5;
                    break;
                }
                case DrawType.Selected:
                {
                    ChildrenPickable = true;
                    AddPolygon(modelFootprint.PolyList[0].PointFList((float)libraryObject.Scale));
                    // Locked objects get the locked brush, all others the selection brush.
                    Brush = sceneryObject.LockStatus == LockStatus.Locked ? DrawingHelper.SYRITIALockedItemBrush : DrawingHelper.SYRITIASelectedItemBrush;
                    if (modelFootprint.PolyList.Length > 1)
                    {
                        for (int i = 1; i < modelFootprint.PolyList.Length; i++)
                        {
                            SYRITIAPoly p = new SYRITIAPoly(layer, this, libraryObject, modelFootprint.PolyList[i]);
						    AddChild(p);
                            p.Draw(DrawType.Selected);
                        }
                    }

                    SYRITIAHandle h;
                    if (IsSmallObject && G.ShowSmallObjectHalos)
                    {
                        float diam = G.LibraryObjectDrawProperties.HaloDiameter;
                        AddEllipse(-diam / 2, -diam / 2, diam, diam);
                        // For small objects the handle size is a third of the halo diameter.
                        h = new SYRITIAHandle(layer, this, G.LibraryObjectDrawProperties.HaloDiameter / 3);
                    }
                    else
                        h = new SYRITIAHandle(layer, this);

                    if (xSize == 0) 
						xSize = 5;
                    if (ySize == 0) 
						ySize = 5;

                    SYRITIACircle c = new SYRITIACircle(insideRadius / 2, Brushes.Red);
                    AddChild(c);

                    // With a record, the handle sits at the horizontal center, 5 units from yMax:
                    // xMin -10, xMax 10 and yMax 20 give (0, 15).
                    if (libraryObjectRecord != null) 
						h.OffsetBy((xMin + xMax) / 2, yMax - 5);

                    AddChild(h);
                    h.Draw(DrawType.Selected);
                    break;
                }
                case DrawType.Night:
                {
                    break;
                }
            }
        }

        /// <summary>
        /// Builds an axis-aligned rectangle from the bounds. In normal mode it adds a black facing
        /// marker and a red center dot. In selected mode it adds a red dot and a drag handle.
        /// </summary>
        private void DrawSimple(DrawType drawType)
        {
            LoadObjectData();
            if (libraryObjectRecord != null) //if it is a known type and we have the dimensions
            {
                ySize = (float)(libraryObjectRecord.Y * libraryObject.Scale);
                xSize = (float)(libraryObjectRecord.X * libraryObject.Scale);
                if (DefinedUnits.Dimension == DimensionUnits.Meters)
                {
                    xSize /= 3.28084f;
                    ySize /= 3.28084f;
                }
                xMin = (float)(libraryObjectRecord.XMin * libraryObject.Scale);
                xMax = (float)(libraryObjectRecord.XMax * libraryObject.Scale);
                yMin = (float)(-(libraryObjectRecord.YMin * libraryObject.Scale));
                yMax = (float)(-(libraryObjectRecord.YMax * libraryObject.Scale));
            }

            if (yMin == yMax)
            {
                yMin = -ySize / 2;
                yMax = ySize / 2;
            }

            if (xMin == xMax)
            {
                xMin = -xSize / 2;
                xMax = xSize / 2;
            }

            float insideRadius = xSize / 2f;
            if (xSize > ySize) 
				insideRadius = ySize / 2f;
            if (insideRadius > 0.5f) 
				insideRadius = 0.5f;

            // Corners run (xMin,yMin), (xMax,yMin), (xMax,yMax), (xMin,yMax) around the rectangle.
            PointF[] poly = new PointF[4];
            poly[0] = new PointF(xMin, yMin);
            poly[1] = new PointF(xMax, yMin);
            poly[2] = new PointF(xMax, yMax);
            poly[3] = new PointF(xMin, yMax);

            switch (drawType)
            {
                case DrawType.Hidden:
                {
                    break;
                }
                case DrawType.Normal:
                {
                    AddPolygon(poly);
                    if (IsSmallObject && G.ShowSmallObjectHalos)
                    {
                        float diam = G.LibraryObjectDrawProperties.HaloDiameter;
                        AddEllipse(-diam / 2, -diam / 2, diam, diam);
                    }
                    // Children are not pickable in normal mode, so the markers do not take picks
                    // away from the shape.
                    ChildrenPickable = false;
                    SetColors();
                    SYRITIACircle c = new SYRITIACircle(insideRadius, Brushes.Black);
                    if (libraryObjectRecord != null)
                    {
                        // Facing is truncated to an int, and the marker goes to the matching edge:
                        // 0 on the yMin edge, 90 on xMin, 180 on yMax and 270 on xMax. Any other
                        // value leaves the marker at the origin.
                        switch ((int)libraryObjectRecord.Facing)
                        {
                            case 0:
                            {
                                c.OffsetBy((xMin + xMax) / 2, yMin);
                                break;
                            }
                            case 90:
                            {
                                c.OffsetBy(xMin, (yMin + yMax) / 2);
                                break;
                            }
                            case 180:
                            {
                                c.OffsetBy((xMin + xMax) / 2, yMax);
                                break;
                            }
                            case 270:
                            {
                                c.OffsetBy(xMax, (yMin + yMax) / 2);
                                break;
                            }
                        }
                    }
                    AddChild(c);
                    if (xSize == 0) 
						xSize = 5;
                    if (ySize == 0) 
						ySize = 5;
                    SYRITIACircle c2 = new SYRITIACircle(insideRadius / 2, Brushes.Red);
                    AddChild(c2);
                    break;
                }
                case DrawType.Selected:
                {
                    AddPolygon(poly);
                    SYRITIAHandle h;
                    if (IsSmallObject && G.ShowSmallObjectHalos)
                    {
                        float diam = G.LibraryObjectDrawProperties.HaloDiameter;
                        AddEllipse(-diam / 2, -diam / 2, diam, diam);
                        h = new SYRITIAHandle(layer, this, G.LibraryObjectDrawProperties.HaloDiameter / 3);
                    }
                    else
                        h = new SYRITIAHandle(layer, this);
                    Brush = sceneryObject.LockStatus == LockStatus.Locked ? DrawingHelper.SYRITIALockedItemBrush : DrawingHelper.SYRITIASelectedItemBrush;
                    Pen = new Pen(Brushes.Orange, .05f);
                    ChildrenPickable = true;
                    if (xSize == 0) 
						xSize = 5;
                    if (ySize == 0) 
						ySize = 5;
                    SYRITIACircle c = new SYRITIACircle(insideRadius / 2, Brushes.Red);
                    AddChild(c);
                    if (libraryObjectRecord != null) 
						h.OffsetBy((xMin + xMax) / 2, yMax - 5);

                    AddChild(h);
                    h.Draw(DrawType.Selected);
                    break;
                }
                case DrawType.Night:
                {
                    break;
                }
            }
        }

        /// <summary>
        /// Chooses the fill by record type and passes the night flag and darken factor through.
        /// Unmatched types, KnownLibrary among them, use the known color. With no record, neither
        /// the brush nor the pen changes.
        /// </summary>
        public override void SetColors()
        {
            if (libraryObjectRecord == null) return;

            switch (libraryObjectRecord.LibraryObjectType)
            {
                case LibraryObjectType.UnknownLibrary:
                {
                    SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.LIBRARY_OBJECT_UNKNOWN), G.Night, G.NightDarkenFactor);
                    break;
                }
                case LibraryObjectType.StockObject:
                {
                    SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.LIBRARY_OBJECT_STOCK), G.Night, G.NightDarkenFactor);
                    break;
                }
                case LibraryObjectType.UserModel:
                {
                    SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.USER_MODEL), G.Night, G.NightDarkenFactor);
                    break;
                }
                default:
                {
                    SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.LIBRARY_OBJECT_KNOWN), G.Night, G.NightDarkenFactor);
                    break;
                }
            }

            Pen = new Pen(Brushes.Gray, .005f);
        }

        public bool GuidChanged
        {
            set { guidChanged = value; }
        }

        public bool IsSmallObject
        {
            // Small when the scaled footprint area falls below the configured minimum.
            get { return Area < G.LibraryObjectDrawProperties.MinimumArea; }
        }

        /// <summary>
        /// Width times scale times length times scale, with width and length divided by 3.28084
        /// first under meter units. For example, 32.8 by 65.6 at scale 1 gives about 10 by 20, so
        /// about 200.
        /// </summary>
        public double Area
        {
            get
            {
                double dWidth  = libraryObject.Width;
                double dlength = libraryObject.Length;
                if (DefinedUnits.Dimension == DimensionUnits.Meters)
                {
                    dWidth  /= 3.2808399200439453;
                    dlength /= 3.2808399200439453;
                }
                return dWidth * libraryObject.Scale * (dlength * libraryObject.Scale);
            }
        }

        /// <summary>
        /// Setting a new footprint changes the polygon-or-rectangle choice at the next draw.
        /// </summary>
        public FSModelFootprint ModelFootprint
        {
            get { return modelFootprint; }
            set { modelFootprint = value; }
        }

        #endregion Public Methods

        #endregion Methods
    }
}
