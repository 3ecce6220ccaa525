/*
 * Builds a fixed background grid of light gray lines spanning -50000 to 50000 on both axes. The
 * constructor makes the node undraggable, unpickable and transparent. DrawGrid hands the node to
 * the layer manager. Draw runs the base drawing, adds lines only for the Normal draw type, then
 * requests a repaint.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;
using Flightsim = WelnoVex.Flightsim;
using SceneryObject = WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Helpers;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable()]
    public class SYRITIAGrid :
        SYRITIAShapeBase
    {
        private GraphicsPath gridLine = new GraphicsPath();
        /// <summary>
        /// This is the far end of every line and the limit of both loops; the near end is the
        /// literal -50000, so the grid is symmetric about the origin.
        /// </summary>
        private const float length = 50000;

        public SYRITIAGrid()
        {
            drawn = false;
            IsDraggable = false;

            ShapeType = ShapeType.Grid;
            initialize();
        }

        private void initialize()
        {
            // Hit tests skip the grid and its line children, so clicks are not taken by it.
            Pickable = false;
            ChildrenPickable = false;
            Brush = Brushes.Transparent;

            SceneryObject = new SceneryObject.SceneryBase();

            drawn = false;
        }

        public void DrawGrid()
        {
            G.Layers.AssignLayer(this);
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);

            doDrawing(drawType);

            InvalidatePaint();
        }

        private void doDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                // Only Normal adds lines; Hidden, Selected and any other type add nothing.
                default:
                    break;

                case DrawType.Hidden:
                    break;

                case DrawType.Normal:
                    drawNormal();
                    break;

                case DrawType.Selected:
                    break;
            }
        }

        private void drawNormal()
        {

            Pen = Pens.LightGray;

            // Each pass adds one horizontal line above the axis and one below it. With a
            // G.GridSpacing of 100 the offset runs 0, 100, …, 50000, which is 501 passes and 1002
            // lines. The spacing must be above zero for the loop to end.
            for (float increment = 0; increment <= length; increment += G.GridSpacing)
            {
                PPath gridLine = PPath.CreateLine(-50000, -increment,
                    length, -increment);

                gridLine.Brush = Brush;
                gridLine.Pen = Pen;

                AddChild(gridLine);

                gridLine = PPath.CreateLine(-50000, increment,
                    length, increment);

                gridLine.Brush = Brush;
                gridLine.Pen = Pen;

                AddChild(gridLine);
            }

            // The vertical lines use the same stepping, placed right and left of the axis and
            // spanning the full height.
            for (float increment = 0; increment <= length; increment += G.GridSpacing)
            {
                PPath gridLine = PPath.CreateLine(increment, -50000,
                    increment, (float)length);

                gridLine.Brush = Brush;
                gridLine.Pen = Pen;

                AddChild(gridLine);

                gridLine = PPath.CreateLine(-increment, -50000,
                   -increment, (float)length);

                gridLine.Brush = Brush;
                gridLine.Pen = Pen;

                AddChild(gridLine);
            }
        }
    }
}
