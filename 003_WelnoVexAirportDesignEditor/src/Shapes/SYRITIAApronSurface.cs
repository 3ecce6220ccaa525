using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Event;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// This shape is only a filled polygon. It is never picked or dragged itself, and it has no
    /// outline.
    /// </summary>
    [System.Serializable]
    // this class is implemented as being part of the apron record
    // it is not independent of the apron and only displayed when the apron
    // is selected
    public class SYRITIAApronSurface : SYRITIAShapeBase
    {
        private SYRITIAApronSurface currentState;

        private Apron apron;



        // constructor
        public SYRITIAApronSurface()
        {

        }

        public SYRITIAApronSurface(Apron pApron, PLayer pLayer)
        {
            sceneryObject = pApron;
            apron = pApron;

            // The layer must be set before initialize, because initialize draws straight away.
            SetLayer(pLayer);

            initialize();

        }

        private void initialize()
        {
            drawn = false;
            IsDraggable = false;
            // Clicks pass through to the shapes underneath.
            Pickable = false;

            // set the shape type
            shapeType = ShapeType.Apron;

            // draw it
            Draw(DrawType.Normal);

            // Cleared after the first draw, so the polygon fill has no outline.
            Pen = null;
        }

        /// <summary>
        /// Only this shape's own state is pushed. Nothing is passed on to the apron.
        /// </summary>
        public override void Do(bool cascade)
        {
           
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
               

                // save the restore state
                SaveState();

                // push the current states onto the redo stack
                redoStack.Push(currentState);

                // update the current state from the undo stack
                currentState = (SYRITIAApronSurface)undoStack.Pop();

                // restore the state
                RestoreState();
            }
        }

        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
              
                // save the restore state
                SaveState();

                // push the current states onto the undo stack
                undoStack.Push(currentState);

                // update the current state from the undo stack
                currentState = (SYRITIAApronSurface)redoStack.Pop();

                // restore the state
                RestoreState();
            }
        }


        public override void SaveState()
        {
            // The saved state is a new instance built with the empty constructor, so it holds no
            // apron.
            currentState = new SYRITIAApronSurface();
        }

        public override void RestoreState()
        {
        }

        public override void Draw(DrawType drawType)
        {
            // The base draw runs first, then the polygon geometry is added, and then the shape is
            // marked for repaint.
            base.Draw(drawType);

            doDrawing(drawType);

            InvalidatePaint();

        }


        public override void EndDrag()
        {
            base.EndDrag();
        }




        private void doDrawing(DrawType drawType)
        {
            // prevent children from being pickable
            ChildrenPickable = false;

            switch(drawType)
            {
                case DrawType.Hidden:
                    // nothing to draw

                    break;
                case DrawType.Normal:
                    // can't draw without any vertices
                    if(apron.Items.Count < 2)
                        return;

                    // Each vertex becomes an offset XY point in the apron's item order, and that
                    // order sets the polygon's winding.
                    PointF[] polyPoints = new PointF[apron.Items.Count];

                    int count = 0;
                    foreach(Vertex v in apron.Items)
                    {
                        polyPoints[count] = CoordinateTransforms.CoordinatesToOffsetXY(v, FSEnvironment.CoordMathMethod);
                        count++;
                    }

                    // draw tne polygon
                    AddPolygon(polyPoints);

                    // set the brush color fir the apron
                    SetBrush(SYRITIAShapeHelper.SurfaceColor(apron.Surface), G.Night, G.NightDarkenFactor);

                    break;
                case DrawType.Selected:

                    break;
                case DrawType.Night:
                    break;
            }
        }

       
        public override void SetColors()
        {
           
        }

    }
}
