/*
 * Wraps a generic-building scenery object as a draggable Piccolo map shape and draws its footprint
 * as a rectangle rotated to the object's heading. Draw first undoes the previous heading and
 * offset. It then rebuilds the geometry through doDrawing, which gets the size from the first
 * child item via getFootprint, and reapplies the offset and heading. Name builds a multi-line
 * description and relies on currentType, which getFootprint sets. Do, Undo and Redo forward to the
 * scenery object's own history and move currentState between the inherited undo and redo stacks.
 */
using System;
using System.Drawing;
using UMD.HCIL.Piccolo;

using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIAGenericBuilding : SYRITIAShapeBase
    {
        #region Data members

        // Scenery information
        private readonly SceneryObject building;
        /// <summary>
        /// Footprint in drawing units, recomputed by getFootprint on every draw; it is 25 when no
        /// size can be read.
        /// </summary>
        private float drawWidth;
        private float drawLength;

        // For undo/redo
        private SYRITIAGenericBuilding currentState;
        /// <summary>
        /// Kind label shown by Name; it stays "Generic Building" until a draw recognizes the first
        /// child item's type.
        /// </summary>
        private string currentType = "Generic Building";

        #endregion

        #region Constructor
        /// <summary>
        /// Leaves building null; of the methods here only getFootprint checks for that.
        /// </summary>
        public SYRITIAGenericBuilding()
        {
            // Empty
        }

        /// <summary>
        /// Requires a non-null argument, since its Name is read at once; setting Tag links the
        /// scenery object back to this shape.
        /// </summary>
        public SYRITIAGenericBuilding(SceneryObject pBuilding)
        {
            // Initialize scenery and object ID
            sceneryObject = pBuilding;
            building = pBuilding;
            displayName = pBuilding.Name;
            pBuilding.Tag = this;
            initialize();
        }

        private void initialize()
        {
            // Draw flags
            drawn = false;
            IsDraggable = true;

            // Color settings
            shapeType = ShapeType.GenericBuilding;
            G.Layers.AssignLayer(this);
        }
        #endregion

        #region Do/Undo/Redo/State
        #region Do
        /// <summary>
        /// Records the change on the scenery object, then pushes currentState and clears redo, so a
        /// new action discards anything that could have been redone.
        /// </summary>
        public override void Do(bool cascade)
        {
            building.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }
        #endregion

        #region Undo
        public override void Undo(bool cascade)
        {
            // With an empty undo stack the call does nothing, and the scenery object is not undone
            // either.
            if (undoStack.Count > 0)
            {
                building.Undo(true);
                SaveState();
                redoStack.Push(currentState);

                // Entries are cast to this class, so every value pushed on these stacks must be a
                // SYRITIAGenericBuilding or null.
                currentState = (SYRITIAGenericBuilding)undoStack.Pop();
                RestoreState();
            }
        }
        #endregion

        #region Redo
        public override void Redo(bool cascade)
        {
            // Mirror of Undo: the current state moves to the undo stack and the top redo entry
            // becomes current.
            if (redoStack.Count > 0)
            {
                building.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIAGenericBuilding)redoStack.Pop();
                RestoreState();
            }
        }
        #endregion

        #region State
        public override void SaveState()
        {
            // Nothing to do here...
        }

        public override void RestoreState()
        {
            // Nothing to do here either
        }
        #endregion

        #endregion

        #region Draw methods
        public override string Name()
        {
            // Lines are joined with \r\n; the heading uses "000.0", so 7.5 shows as "007.5".
            string s = "Generic Building";
            s = s + "\r\nType: " + currentType;
            if (U.GnbInDatabase(building.ObjectID()))
            {
                // Side effect: the looked-up database name is stored on the scenery object before
                // it is shown.
                building.DatabaseName = U.GetGnbDatabaseName(building.ObjectID());
                s = s + "\r\nDesc: " + building.DatabaseName;
            }
            s = s + "\r\nShows At: " + building.ImageComplexity;
            s = s + "\r\nHeading:  " + building.Heading.ToString("000.0");
            s = s + "\r\nIs Stock: " + building.IsStock;
            return s;
        }

        public override string ShortName()
        {
            return "Generic Building";
        }
        #endregion

        #region Draw and color functions
        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);

            // Rotate the shape back to north and remove offset
            if (drawn)
            {
                // Reversing the old heading and offset keeps redraws from stacking rotations;
                // drawn at 90 and then at 120, the shape is turned by -90 and then by 120.
                RotateBy(-currentHeading);
                ReverseOffset();
            }

            drawn = true;

            // Draw the shape
            doDrawing(drawType);

            // Set offset based on SYRITIA coordinates and rotate
            SetOffset();
            RotateBy((float)building.Heading);
            // The applied heading is kept so the next Draw can reverse exactly this rotation.
            currentHeading = (float)building.Heading;

            InvalidatePaint();
        }

        private void doDrawing(DrawType drawType)
        {
            // Runs before every draw, so the size and currentType follow the current scenery data.
            getFootprint();
            switch (drawType)
            {
                case DrawType.Hidden:
                {
                    break;
                }
                case DrawType.Normal:
                {
                    // The rectangle is centred on the origin so the later rotation turns it about
                    // its centre; a 25 by 25 footprint starts at (-12.5, -12.5).
                    AddRectangle(-drawWidth / 2, -drawLength / 2, drawWidth, drawLength);
                    SetColors();
                    ChildrenPickable = false;

                    // In the event of draw width or length == 0, just set to 5
                    if (drawWidth == 0)  drawWidth = 5;
                    if (drawLength == 0) drawLength = 5;

                    break;
                }
                case DrawType.Selected:
                {
                    AddRectangle(-drawWidth / 2, -drawLength / 2, drawWidth, drawLength);
                    Brush = U.SelectionBrush(sceneryObject);
                    Pen = new Pen(Brushes.Orange, 0.05f);

                    ChildrenPickable = true;

                    // In the event of draw width or length == 0, just set to 5
                    if (drawWidth == 0) drawWidth = 5;
                    if (drawLength == 0) drawLength = 5;

                    var handle = new SYRITIAHandle(layer, this);
                    // Places the handle 5 units beyond the top edge (negative Y), for example at
                    // -17.5 for a length of 25.
                    handle.OffsetBy(0, -drawLength / 2 - 5);
                    AddChild(handle);
                    handle.Draw(DrawType.Selected);
                    break;
                }
            }
        }

        public override void SetColors()
        {
            // Requires a pen and brush
            Pen = new Pen(Brushes.Black, 0.05f);
            SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.GENERIC_BUILDING), G.Night, G.NightDarkenFactor);
        }

        private void getFootprint()
        {
            // Defaults
            drawWidth = 25.0f;
            drawLength = 25.0f;

            // Defensive programming: if we don't have anything to work with.
            if (building == null)
            {
                // These early exits keep 25 by 25 and skip the metric step below, so this fallback
                // stays 25 even in metre mode.
                return;
            }
            if (building.Items == null)
            {
                return;
            }
            if (building.Items.Count == 0)
            {
                return;
            }

            // Associated record
            var sceneryObject = building.Items[0];
            // Only the first child item is read, and here the local name hides the inherited
            // field; an unlisted type keeps the defaults and leaves currentType unchanged.
            if (sceneryObject != null)
            {
                // Calculate the draw width and height according to the type
                switch (sceneryObject.Type)
                {
                    case Flightsim.Enumerations.SceneryObjectType.FlatRoofBuilding:
                    {
                        // Each cast relies on Type matching the concrete class; SizeX becomes the
                        // width and SizeZ the length.
                        var flr = (FlatRoofBuilding)sceneryObject;
                        drawWidth = flr.SizeX;
                        drawLength = flr.SizeZ;
                        currentType = "Flat Roof Building";
                        break;
                    }
                    case Flightsim.Enumerations.SceneryObjectType.RidgeRoofBuilding:
                    {
                        var rrf = (RidgeRoofBuilding)sceneryObject;
                        currentType = "Ridge Roof Building";
                        drawWidth = rrf.SizeX;
                        drawLength = rrf.SizeZ;
                        break;
                    }
                    case Flightsim.Enumerations.SceneryObjectType.MultiSidedBuilding:
                    {
                        var mpl = (MultiSidedBuilding)sceneryObject;
                        currentType = "Multi Sided Building";
                        drawWidth = (float)mpl.SizeX;
                        drawLength = (float)mpl.SizeZ;
                        break;
                    }
                    case Flightsim.Enumerations.SceneryObjectType.PeakedRoofBuilding:
                    {
                        var pkr = (PeakedRoofBuilding)sceneryObject;
                        currentType = "Peak Roof Building";
                        drawWidth = pkr.SizeX;
                        drawLength = pkr.SizeZ;
                        break;
                    }
                    case Flightsim.Enumerations.SceneryObjectType.PyramidalBuilding:
                    {
                        var pyr = (PyramidalBuilding)sceneryObject;
                        currentType = "Pyramidal Building";
                        drawWidth = (float)pyr.SizeX;
                        drawLength = (float)pyr.SizeZ;
                        break;
                    }
                    case Flightsim.Enumerations.SceneryObjectType.SlantRoofBuilding:
                    {
                        var srf = (SlantRoofBuilding)sceneryObject;
                        currentType = "Slant Roof Building";
                        drawWidth = srf.SizeX;
                        drawLength = srf.SizeZ;
                        break;
                    }
                }
            }
            // Deal with Metric
            if (Flightsim.Common.DefinedUnits.Dimension == Flightsim.Enumerations.DimensionUnits.Meters)
            {
                // Sizes are taken as feet and converted at 3.28084 feet per metre, so a 25-foot
                // side becomes about 7.62.
                drawWidth = drawWidth / 3.28084f;
                drawLength = drawLength / 3.28084f;
            }
        }
        #endregion
    }
}
