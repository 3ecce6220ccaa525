/*
 * Draws runway edge lights as two mirrored columns set 0.75 outside each half-width, plus
 * four-light green bars at both ends of each column. Draw stretches the spacing so the lights fill
 * length minus one nominal step, then colours each one from its distance along the column. A
 * positive offset turns the end bars on that side red and adds a second green bar at the displaced
 * position.
 */
using System;
using System.Drawing;
using WelnoVex.Flightsim.Enumerations;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    public class SYRITIARunwayEdgeLights : PPath
    {
        private const float outsideEdgeBy = 0.75f;
        private const float precisionDistance = 609.6f;

        private RunwayLightType lightType;
        private float length;
        private bool precision;
        private float width;
        private float primaryOffset;
        private float secondaryOffset;
        private float separation = 60;


        public SYRITIARunwayEdgeLights(double pWidth, double pLength, float pPrimaryOffset, float pSecondaryOffset, RunwayLightType pLightType, bool pPrecision)
        {
            this.width = (float)pWidth;
            this.length = (float)pLength;
            this.lightType = pLightType;
            this.precision = pPrecision;
            this.primaryOffset = pPrimaryOffset;
            this.secondaryOffset = pSecondaryOffset;
            this.Draw();
        }

        public void Draw()
        {
            // For length 1000, offsetLength is 940, which gives 15 lights at spacing about 62.67,
            // from 62.67 to 940. After the -500 shift they span about -437 to 440.
            float offsetLength = this.length - this.separation;
            int noLights = (int)Math.Floor(offsetLength / this.separation);
            this.separation = offsetLength / noLights;
            this.Brush = System.Drawing.Brushes.Red;
            this.Pen = null;
            PPath leftSide = new PPath();
            PPath rightSide = new PPath();
            Color pointColor;
            float backspace = this.separation;



            for (int idx = 0; idx < noLights; idx++)
            {

                // precision landing lights are white unless they are within
                // 2000 ft of either end in which case they are yellow
                if (this.precision)
                {
                    if (backspace < SYRITIARunwayEdgeLights.precisionDistance) pointColor = System.Drawing.Color.Yellow;
                    else if (this.length - backspace < SYRITIARunwayEdgeLights.precisionDistance) pointColor = System.Drawing.Color.Yellow;
                    else pointColor = System.Drawing.Color.White;
                }
                else pointColor = System.Drawing.Color.White;
                // Red is checked after the yellow and white choice, so it overrides them. Lights
                // closer to the start than secondaryOffset, or further than length -
                // primaryOffset, become red, but only when that offset is positive.
                if (this.secondaryOffset > 0 && backspace < this.secondaryOffset) pointColor = System.Drawing.Color.Red;
                else if (this.primaryOffset > 0 && backspace > this.length - this.primaryOffset) pointColor = System.Drawing.Color.Red;

                SYRITIAGroundLight leftVertex = new SYRITIAGroundLight(pointColor, this.lightType);
                SYRITIAGroundLight rightVertex = new SYRITIAGroundLight(pointColor, this.lightType);
                leftVertex.OffsetBy(0, backspace);
                leftSide.AddChild(leftVertex);
                rightVertex.OffsetBy(0, backspace);
                rightSide.AddChild(rightVertex);
                backspace += this.separation;
            }

            // leftSide goes to +x and rightSide to -x. Both move down by half the length, so
            // backspace 0 corresponds to the -y end.
            leftSide.OffsetBy(this.width / 2 + SYRITIARunwayEdgeLights.outsideEdgeBy, -(this.length / 2));
            rightSide.OffsetBy(-(this.width / 2 + SYRITIARunwayEdgeLights.outsideEdgeBy), -(this.length / 2));

            this.AddChild(leftSide);
            this.AddChild(rightSide);

            PPath leftEnd = drawEndLights();
            leftEnd.OffsetBy(this.width / 2 + SYRITIARunwayEdgeLights.outsideEdgeBy, -(this.length / 2));
            this.AddChild(leftEnd);
            // these are optional
            if (this.secondaryOffset > 0)
            {
                // Walks every node in the bar's subtree, including the bar itself, and sets each
                // brush colour to red.
                foreach (PPath narray in leftEnd.AllNodes)
                {
                    narray.BrushColor = Color.Red;
                }
                PPath leftMarker = drawEndLights();
                // The added green bar sits secondaryOffset inward from the -y end, at the
                // displaced position.
                leftMarker.OffsetBy(this.width / 2 + SYRITIARunwayEdgeLights.outsideEdgeBy, -(this.length / 2 - this.secondaryOffset));
                this.AddChild(leftMarker);
            }

            PPath rightEnd = drawEndLights();
            rightEnd.OffsetBy(-(this.width / 2 + SYRITIARunwayEdgeLights.outsideEdgeBy), -(this.length / 2));
            this.AddChild(rightEnd);
            // these are optional
            if (this.secondaryOffset > 0)
            {
                foreach (PPath narray in rightEnd.AllNodes)
                {
                    narray.BrushColor = Color.Red;
                }
                PPath rightMarker = drawEndLights();
                rightMarker.OffsetBy(-(this.width / 2 + SYRITIARunwayEdgeLights.outsideEdgeBy), -(this.length / 2 - this.secondaryOffset));
                this.AddChild(rightMarker);
            }



            // The bars at +length/2 follow the same pattern, driven by primaryOffset.
            PPath leftEndT = drawEndLights();
            leftEndT.OffsetBy(this.width / 2 + SYRITIARunwayEdgeLights.outsideEdgeBy, this.length / 2);
            this.AddChild(leftEndT);
            // these are optional
            if (this.primaryOffset > 0)
            {
                foreach (PPath narray in leftEndT.AllNodes)
                {
                    narray.BrushColor = Color.Red;
                }
                PPath leftMarkerT = drawEndLights();
                leftMarkerT.OffsetBy(this.width / 2 + SYRITIARunwayEdgeLights.outsideEdgeBy, this.length / 2 - this.primaryOffset);
                this.AddChild(leftMarkerT);
            }


            PPath rightEndT = drawEndLights();
            rightEndT.OffsetBy(-(this.width / 2 + SYRITIARunwayEdgeLights.outsideEdgeBy), this.length / 2);
            this.AddChild(rightEndT);
            // these are optional
            if (this.primaryOffset > 0)
            {
                foreach (PPath narray in rightEndT.AllNodes)
                {
                    narray.BrushColor = Color.Red;
                }
                PPath rightMarkerT = drawEndLights();
                rightMarkerT.OffsetBy(-(this.width / 2 + SYRITIARunwayEdgeLights.outsideEdgeBy), this.length / 2 - this.primaryOffset);
                this.AddChild(rightMarkerT);
            }
        }

        /// <summary>
        /// Builds four green lights at x = -6, -2, 2 and 6, centred on the bar's origin; callers
        /// position the bar afterwards.
        /// </summary>
        private PPath drawEndLights()
        {
            PPath lightBarF = new PPath();
            SYRITIAGroundLight marker;
            marker = new SYRITIAGroundLight(Color.LawnGreen, this.lightType);
            marker.OffsetBy(-6, 0);
            lightBarF.AddChild(marker);
            marker = new SYRITIAGroundLight(Color.LawnGreen, this.lightType);
            marker.OffsetBy(-2, 0);
            lightBarF.AddChild(marker);
            marker = new SYRITIAGroundLight(Color.LawnGreen, this.lightType);
            marker.OffsetBy(2, 0);
            lightBarF.AddChild(marker);
            marker = new SYRITIAGroundLight(Color.LawnGreen, this.lightType);
            marker.OffsetBy(6, 0);
            lightBarF.AddChild(marker);

            return lightBarF;
        }
    }
}
