/*
 * Shows one polygon of a library scenery object as a pickable, draggable child of another shape,
 * scaled by the object's Scale. The shape shares its parent's scenery object and takes its name
 * from Parent. Draw appends the polygon for the Normal and Selected modes and adds a selection
 * fill for Selected. Every mode ends with a repaint.
 */
using System;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable()]
    public class SYRITIAPoly : SYRITIAShapeBase
    {
        private PolyD poly;
        private LibraryObject libraryObject;

        #region Constructors

        /// <summary>
        /// This constructor casts the parent's scenery object to LibraryObject and leaves poly
        /// unassigned; the other constructor supplies the polygon explicitly.
        /// </summary>
        public SYRITIAPoly(PLayer pLayer, SYRITIAShapeBase pParent)
        {
            layer = pLayer;
            parent = pParent;
            sceneryObject = pParent.SceneryObject;
            libraryObject = (LibraryObject) sceneryObject;
            initialize();
        }

        public SYRITIAPoly(PLayer pLayer, SYRITIAShapeBase pParent, LibraryObject pLibraryObject, PolyD pPoly)
        {
            layer = pLayer;
            parent = pParent;
            sceneryObject = pParent.SceneryObject;
            libraryObject = pLibraryObject;
            poly = pPoly;

            initialize();
        }

        #endregion

        #region Private Methods

        private void initialize()
        {
            // Pickable lets the polygon receive mouse events, and isDraggable marks it for
            // dragging.
            Pickable = true;
            isDraggable = true;
            shapeType = ShapeType.Poly;
        }

        #endregion

        #region Move Stuff

        /// <summary>
        /// Ending a drag changes nothing for this shape.
        /// </summary>
        public override void EndDrag()
        {
        }

        #endregion

        public override string Name()
        {
            return Parent.Name();
        }

        /// <summary>
        /// Hidden adds no geometry, but Repaint still runs for every mode.
        /// </summary>
        public void Draw(DrawType drawType)
        {
            switch (drawType)
            {
                    case DrawType.Normal:
                    // Scale is cast to float and handed to PointFList, which yields the points to
                    // add.
                    AddPolygon(poly.PointFList((float)libraryObject.Scale));    
                    break;

                    case DrawType.Hidden:
                    break;

                    case DrawType.Selected:
                    AddPolygon(poly.PointFList((float)libraryObject.Scale));
                    Brush = DrawingHelper.SYRITIASelectedItemBrush;
                    // A very thin gray outline of width 0.005 goes with the selection brush.
                    Pen = new Pen(Color.Gray, 0.005f);
                    break;
            }
            
            Repaint();
        }


    }
}
