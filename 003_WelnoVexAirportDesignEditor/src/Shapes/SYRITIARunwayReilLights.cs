/*
 * Places two white strobes, 7.5 outside each runway edge and 2.5 beyond the threshold of the
 * chosen end. With length 1000, width 30, primaryOffset 0 and primary true, they land at (-22.5,
 * 502.5) and (22.5, 502.5).
 */
using System.Drawing;
using WelnoVex.Flightsim.Enumerations;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    public class SYRITIARunwayReilLights : PPath
    {
        private const float outsideBy = 7.5f;
        private const float setBack = 2.5f;

        private float length;
        private bool primary;
        private float primaryOffset;
        private float secondaryOffset;
        private float width;


        public SYRITIARunwayReilLights(float pLength, float pWidth, float pPrimaryOffset, float pSecondaryOffset, bool pPrimary)
        {
            this.length = pLength;
            this.width = pWidth;
            this.primaryOffset = pPrimaryOffset;
            this.secondaryOffset = pSecondaryOffset;
            this.primary = pPrimary;
            this.Draw();
        }

        public void Draw()
        {
            // these are always white, separate for convenience

            SYRITIAGroundStrobe leftReil = new SYRITIAGroundStrobe(System.Drawing.Color.White);
            SYRITIAGroundStrobe rightReil = new SYRITIAGroundStrobe(System.Drawing.Color.White);
            // The primary end is on +y and uses primaryOffset; the other end mirrors the y value
            // and uses secondaryOffset.
            if (this.primary)
            {
                leftReil.OffsetBy(-(this.width / 2 + SYRITIARunwayReilLights.outsideBy), this.length / 2 - this.primaryOffset + SYRITIARunwayReilLights.setBack);
                rightReil.OffsetBy(this.width / 2 + SYRITIARunwayReilLights.outsideBy, this.length / 2 - this.primaryOffset + SYRITIARunwayReilLights.setBack);
            }
            else
            {
                leftReil.OffsetBy(-(this.width / 2 + SYRITIARunwayReilLights.outsideBy), -(this.length / 2 - this.secondaryOffset + SYRITIARunwayReilLights.setBack));
                rightReil.OffsetBy(this.width / 2 + SYRITIARunwayReilLights.outsideBy, -(this.length / 2 - this.secondaryOffset + SYRITIARunwayReilLights.setBack));
            }
            this.AddChild(leftReil);
            this.AddChild(rightReil);


        }
    }
}
