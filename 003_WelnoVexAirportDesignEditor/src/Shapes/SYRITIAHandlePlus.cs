/*
 * A selection frame for another shape, drawn as a rectangle the size of the parent's bounds, with
 * an orange stem and a round handle above it. It takes the parent's scenery object and name. Draw
 * positions and rotates it to the scenery object's heading, first undoing the previous draw's
 * offset and rotation as the background image does. Only the Selected draw type adds children; the
 * others leave it empty.
 */
using System;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;
using System.Drawing;
using UMD.HCIL.Piccolo.Util;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using System.Windows.Forms;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using UMD.HCIL.Piccolo.Event;
using WelnoVex.Flightsim.Types;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.Flightsim.Helpers;
using AMS.Profile;
using System.Drawing.Imaging;




namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIAHandlePlus : SYRITIAShapeBase
    {
        #region Constructors
        public SYRITIAHandlePlus()
        {
        }

        public SYRITIAHandlePlus(SYRITIAShapeBase pParent)
        {
            this.parent = pParent;
            this.sceneryObject = pParent.SceneryObject;
            this.initialize();
        }
        #endregion

        private void initialize()
        {
            this.drawn = false;
            this.IsDraggable = true;
            this.shapeType = ShapeType.HandlePlus;
            G.Layers.AssignLayer(this);
        }


        #region Operations
        public override string Name()
        {
            return this.Parent.Name();
        }

        public override string ShortName()
        {
            return "Handle Plus";
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);

            // Undoing the earlier rotation and offset keeps transforms from piling up across
            // redraws.
            if (drawn)
            {
                this.RotateBy((float)-currentHeading);
                this.ReverseOffset();
            }

            this.drawn = true;
            this.SceneryObject.Centroid();

            this.doDrawing(drawType);
            this.SetOffset();
            this.RotateBy((float)this.sceneryObject.Heading);
            currentHeading = (float)this.sceneryObject.Heading;

            this.InvalidatePaint();
        }

        private void doDrawing(DrawType drawType)
        {
            float pWidth = this.Parent.Bounds.Width;
            float pHeight = this.Parent.Bounds.Height;

            // In feet mode the parent bounds are divided by 3.28084, the feet-to-meters factor, so
            // a width of 328.084 becomes 100.
            if (DefinedUnits.Dimension == DimensionUnits.Feet)
            {
                pWidth /= 3.28084f;
                pHeight /= 3.28084f;
            }

            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    break;
                case DrawType.Selected:
                    SYRITIARectangle rectangle = new SYRITIARectangle(pWidth, pHeight, null, Pens.BlueViolet);
                    this.AddChild(rectangle);
                    // The stem starts at the origin and ends at a y that also depends on this
                    // node's current Offset.Y. The handle, by contrast, goes at the fixed y of
                    // -pHeight/2 - 10.
                    PPath pLine = PPath.CreateLine(0, 0, 0, this.Offset.Y - pHeight / 2.0f - 10);
                    pLine.Pen = Pens.Orange;
                    pLine.Brush = null;
                    this.AddChild(pLine);
                    SYRITIAHandle handle = new SYRITIAHandle(this.layer, this);
                    // The handle sits 10 units above the rectangle's top edge: for a height of 40
                    // it is centred at y = -30.
                    handle.TranslateBy(0, -pHeight / 2.0f - 10);
                    this.AddChild(handle);
                    handle.Draw(DrawType.Selected);
                    break;
                case DrawType.Night:
                    break;
            }
        }

        public override void SetColors()
        {
            this.Visible = !G.Night;
        }

        #endregion 
    }
}
