/*
 * Draws a red circle showing how far a stock navaid may be moved, centred on the navaid's stock
 * location, and shows a tooltip while the pointer is over it. SetPosition chooses a radius in
 * nautical miles from the target simulator version and the navaid type, then redraws. doDrawing
 * converts that radius to metres before adding the circle. The shape can't be dragged, and the
 * tooltip node is added to the canvas layer on mouse enter and removed on mouse leave.
 */
using System;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIASafeMoveArea : SYRITIAShapeBase
    {
        private double heading;
        private double latitude;
        private double longitude;
        private float radius;
        private PText toolTipNode;
        private readonly PCanvas pCanvas;

        public SYRITIASafeMoveArea(PCanvas canvas)
        {
            sceneryObject = new SceneryBase();
            pCanvas = canvas;
            drawn = false;
            shapeType = ShapeType.SafeMoveArea;
            IsDraggable = false;
            Draw(DrawType.Normal);
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            if (drawn)
            {
                ReverseOffset();
            }
            drawn = true;
            doDrawing(drawType);
            SetOffset();
            InvalidatePaint();
        }

        public override string Name()
        {
            string name = "Max Move Area for Navaid";
            return name;
        }

        public override void OnMouseEnter(PInputEventArgs e)
        {
            toolTipNode = new PText();
            toolTipNode.TextBrush = Brushes.White;
            PointF p = e.Position;
            // Sizes and distances are divided by the zoom so the tooltip keeps the same on-screen
            // size; at zoom 2 the 9-point font becomes 4.5 and the text sits 10 units right of the
            // pointer and 2.5 units up.
            float zoom = pCanvas.Camera.ViewScale;
            p = e.Path.CanvasToLocal(p, pCanvas.Camera);
            toolTipNode.Text = "**Safe Move Area for Navaid**";
            toolTipNode.Font = new Font("Arial", 9f/zoom);
            toolTipNode.SetOffset(p.X + 20f/zoom, p.Y - 5f/zoom);
            // Rotated opposite to SYRITIAEnvironment.RotateAngle to counter that rotation.
            toolTipNode.RotateBy(-SYRITIAEnvironment.RotateAngle); 
            var boundary = PPath.CreateRectangle(toolTipNode.X, toolTipNode.Y, toolTipNode.Width, toolTipNode.Height);
            boundary.Pen = Pens.Red;
            boundary.Brush = Brushes.Transparent;
            toolTipNode.AddChild(boundary);
            pCanvas.Layer.AddChild(toolTipNode);
            toolTipNode.Repaint();
        }

        public override void OnMouseLeave(PInputEventArgs e)
        {
            pCanvas.Layer.RemoveChild(toolTipNode);
        }

        private void doDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    Brush = null;
                    // Converts nautical miles to metres in the field itself, so radius must be set
                    // again before each Normal draw; 29 becomes 53,708 and the ellipse spans
                    // 107,416 across.
                    radius *= 1852;
                    AddEllipse(-radius, -radius, radius*2, radius*2);
                    // Adds a 50-by-50 ellipse whose bounding box starts at the centre.
                    AddEllipse(0, 0, 50, 50);
                    Pen = new Pen(Brushes.Red, 10);
                    break;
                case DrawType.Selected:
                    break;
                case DrawType.Night:
                    break;
            }
        }

        public void SetPosition(SceneryBase item)
        {
            // Drawing as Hidden adds no geometry, and non-stock items and rejected navaids return
            // before any Normal draw.
            Draw(DrawType.Hidden);
            if (!item.IsStock) return;
            sceneryObject.Position = item.StockLocation;
            switch (FSEnvironment.TargetVersion)
            {
                // FS9 gives TACANs a radius of 29 NM and off-airport NDBs and VORs 3 NM; navaids
                // on an airport and other types get no circle.
                case FSVersion.FS9:
                    switch (item.Type)
                    {
                        case SceneryObjectType.Tacan:
                            radius = 29f;
                            Draw(DrawType.Normal);
                            break;
                        case SceneryObjectType.Ndb:
                            Ndb i = (Ndb)item;
                            if (i.OnAirport) return;
                            radius = 3f;
                            Draw(DrawType.Normal);
                            break;
                        case SceneryObjectType.Vor:
                            Vor j = (Vor)item;
                            if (j.OnAirport) return;
                            radius = 3f;
                            Draw(DrawType.Normal);
                            break;
                    }
                    break;
                case FSVersion.FSX:
                case FSVersion.FSXSE:
                case FSVersion.ESP:
                case FSVersion.P32:
                case FSVersion.P35:
                    // The later versions listed here draw a circle only for TACANs.
                    if (item.Type != SceneryObjectType.Tacan) return;
                    radius = 29f;
                    Draw(DrawType.Normal);
                    break;
            }
        }
    }
}
