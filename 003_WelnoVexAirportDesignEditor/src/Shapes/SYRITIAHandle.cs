/*
 * A small circular grab point that another shape adds as a child. It shares its parent's scenery
 * object and name, draws a filled circle only when Selected, and does nothing when a drag ends.
 */
using System;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;
using System.Drawing;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using UMD.HCIL.Piccolo.Event;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using PointF = System.Drawing.PointF;
using SizeF = System.Drawing.SizeF;


namespace WelnoVex.AirportDesignEditor.Shapes
{
    #region SYRITIAHandle

    /// <summary>
    /// The <see cref="SYRITIAHandle"/> class.  
    /// </summary>
    [Serializable]
    public class SYRITIAHandle : SYRITIAShapeBase
    {
        private float diameter;

        #region Constructors

        public SYRITIAHandle(PLayer pLayer, SYRITIAShapeBase pParent)
        {
            this.layer = pLayer;
            this.parent = pParent;
            this.sceneryObject = pParent.SceneryObject;
            // The two-argument constructor uses a default diameter of 2.
            this.diameter = 2.0f;
            this.initialize();
        }

        public SYRITIAHandle(PLayer pLayer, SYRITIAShapeBase pParent, float pDiameter)
        {
            this.layer = pLayer;
            this.parent = pParent;
            this.sceneryObject = pParent.SceneryObject;
            this.diameter = pDiameter;
            this.initialize();
        }

        #endregion

        private void initialize()
        {
            this.Pickable = true;
            this.isDraggable = true;
            this.shapeType = ShapeType.Handle;
        }

        /// <summary>
        /// An empty override: ending a drag on the handle has no effect of its own.
        /// </summary>
        public override void EndDrag()
        {
            return;
        }

        public override string Name()
        {
            return this.Parent.Name();
        }

        public void Draw(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Normal:
                    break;
                case DrawType.Hidden:
                    break;
                case DrawType.Selected:
                    // The circle is centred on the node origin: diameter 2 spans -1 to 1 on each
                    // axis, so TranslateBy on the handle places its centre.
                    this.AddEllipse(-diameter / 2.0f, -diameter / 2.0f, this.diameter, this.diameter);
                    this.Brush = DrawingHelper.SYRITIASelectedItemBrush;
                    this.Pen = new Pen(Color.Black, 0.15f);
                    break;
            }
            // Normal and Hidden add nothing; every call repaints regardless.
            this.Repaint();
        }
    }

    #endregion
}
