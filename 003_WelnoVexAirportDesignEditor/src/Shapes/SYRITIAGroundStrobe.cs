/*
 * Draws a strobe light as a star of four line children, each a vertical segment through the
 * origin. The four copies differ only in their rotation of 0, 45, 90 and 135, so their eight ends
 * form evenly spaced spokes. The constructor sets the colour and calls Draw once, and every line
 * keeps its colour at night.
 */
using System.Drawing;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    public class SYRITIAGroundStrobe : PPath
    {
        private Color lightColor = Color.White;
        private float lightSize = 1.5f;
        private float penWidth = 0.1f;
        public SYRITIAGroundStrobe(Color pColor)
        {
            lightColor = pColor;
            Draw();
        }
        public void Draw()
        {

            // Each segment runs from (0, -1.5) to (0, 1.5), so it is 3 units long, drawn with a
            // 0.1-wide pen.
            PPath line = PPath.CreateLine(0, -lightSize, 0, lightSize);
            line.DimColorsAtNight = false;
            line.PenColor = lightColor;
            line.PenWidth = penWidth;
            line.Rotation = 0;
            // Each line is its own child node, so its rotation turns only that line about the
            // shared origin.
            AddChild(line);

            line = PPath.CreateLine(0, -lightSize, 0, lightSize);
            line.DimColorsAtNight = false;
            line.PenColor = lightColor;
            line.PenWidth = penWidth;
            line.Rotation = 45;
            AddChild(line);

            line = PPath.CreateLine(0, -lightSize, 0, lightSize);
            line.DimColorsAtNight = false;
            line.PenColor = lightColor;
            line.PenWidth = penWidth;
            line.Rotation = 90;
            AddChild(line);            

            line = PPath.CreateLine(0, -lightSize, 0, lightSize);
            line.DimColorsAtNight = false;
            line.PenColor = lightColor;
            line.PenWidth = penWidth;
            line.Rotation = 135;
            AddChild(line);

        }
    }
}
