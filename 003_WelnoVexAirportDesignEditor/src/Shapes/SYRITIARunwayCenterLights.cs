/*
 * Draws a single column of centreline lights along +y. Their count is floor(length / 17), and the
 * spacing is stretched so the last light sits exactly at length. With useRed, each light within
 * 609.6 of either end gets an extra red light 2 units inward. The whole column then moves down by
 * offset.
 */
using System;
using System.Drawing;
using WelnoVex.Flightsim.Enumerations;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    public class SYRITIARunwayCenterLights : PPath
    {
        private const float redDistance = 609.6f;

        private float length;
        private float offset;
        private Color lightColor;
        private RunwayLightType lightType;
        private bool useRed;
        private float separation = 17f;


        public SYRITIARunwayCenterLights(float pLength, float pOffset, RunwayLightType pLightType, bool pUseRed)
        {
            this.length = pLength;
            this.offset = pOffset;
            this.lightType = pLightType;
            this.useRed = pUseRed;
            this.Draw();
        }

        public void Draw()
        {
            // For length 100 this gives 5 lights at spacing 20, at 20, 40, 60, 80 and 100; the
            // first light is one step from the origin. A length under 17 gives zero lights.
            int noLights = (int)Math.Floor(this.length / this.separation);
            this.separation = this.length / noLights;
            this.Brush = System.Drawing.Brushes.Red;
            this.Pen = null;
            float backspace = 0;
            for (int idx = 0; idx < noLights; idx++)
            {
                SYRITIAGroundLight vertex = new SYRITIAGroundLight(Color.White, this.lightType);
                backspace += this.separation;
                vertex.OffsetBy(0, backspace);

                this.AddChild(vertex);
                if (this.useRed)
                {
                    SYRITIAGroundLight redVertex = new SYRITIAGroundLight(Color.Red, this.lightType);
                    // The start zone is tested first. On a runway shorter than twice 609.6, the
                    // lights that fall in both zones get only the +2 red light.
                    if (backspace < redDistance)
                    {
                        redVertex.OffsetBy(0, backspace + 2);
                        this.AddChild(redVertex);
                    }
                    else if (this.length - backspace < redDistance)
                    {
                        redVertex.OffsetBy(0, backspace - 2);
                        this.AddChild(redVertex);

                    }
                }
            }
            this.OffsetBy(0, -this.offset);
        }
    }
}
