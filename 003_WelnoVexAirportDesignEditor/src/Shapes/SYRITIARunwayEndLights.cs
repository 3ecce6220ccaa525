/*
 * Draws a row of green electrical lights across the runway end, just past the threshold on the
 * chosen end. Draw spreads the lights over width + 8 and stretches the spacing to fit. For width
 * 30, that is 9 lights spaced about 4.22 apart; after the x shift they run from about -17.11 to
 * 16.67. They are then offset 2.5 beyond the threshold.
 */
using System;
using System.Drawing;
using WelnoVex.Flightsim.Enumerations;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    public class SYRITIARunwayEndLights : PPath
    {
        private const float setBack = 2.5f;
        private float length;
        private float width;
        private float primaryOffset;
        private float secondaryOffset;
        private bool primary;
        private float separation = 4f;
        private Color lightColor = Color.LawnGreen;

        public SYRITIARunwayEndLights(float pLength, float pWidth, float pPrimaryOffset, float pSecondaryOffset, bool pPrimary)
        {
            this.length = pLength;
            this.width = pWidth;
            this.primaryOffset = pPrimaryOffset;
            this.secondaryOffset = pSecondaryOffset;
            this.primary = pPrimary;

            Draw();
        }

        public void Draw()
        {
            float offsetWidth = this.width + this.separation * 2;

            int noLights = (int)Math.Floor(offsetWidth / this.separation);
            // The stretched spacing is written back to the field, so both the x shift and any
            // later Draw use it.
            this.separation = offsetWidth / noLights;
            float backspace = 0;
            for (int idx = 0; idx < noLights; idx++)
            {
                SYRITIAGroundLight vertex = new SYRITIAGroundLight(this.lightColor, RunwayLightType.Electrical);
                vertex.OffsetBy(backspace, 0);


                this.AddChild(vertex);
                backspace += this.separation;
            }

            // Uses the same y formula as the approach lights, plus the 2.5 setBack, mirrored for
            // the non-primary end.
            if (this.primary)
                this.OffsetBy(-(this.width / 2 + this.separation / 2), this.length / 2 - this.primaryOffset + SYRITIARunwayEndLights.setBack);
            else
                this.OffsetBy(-(this.width / 2 + this.separation / 2), -(this.length / 2 - this.secondaryOffset + SYRITIARunwayEndLights.setBack));
        }
    }
}
