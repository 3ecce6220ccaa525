/*
 * Draws a runway's touchdown-zone lights as Piccolo nodes: Draw stacks 30 six-light rows from
 * drawLightSet, 30 units apart along Y, then shifts the whole node toward the primary or secondary
 * runway end. The constructor stores the sizes and end offsets and then calls Draw.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using UMD.HCIL.Piccolo.Nodes;
using WelnoVex.Flightsim.Enumerations;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Util;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    public class SYRITIARunwayTouchdownLights : PPath
    {
        private const float setBack = 2.5f;
        private float length;
        private float width;
        private float primaryOffset;
        private float secondaryOffset;
        private bool primary;
        private float separation = 4;
        private Color lightColor = Color.White;
        private RunwayLightType lightType = RunwayLightType.MIRL;

        public SYRITIARunwayTouchdownLights(float pLength, float pWidth, float pPrimaryOffset, float pSecondaryOffset, bool pPrimary)
        {
            length = pLength;
            width = pWidth;
            primaryOffset = pPrimaryOffset;
            secondaryOffset = pSecondaryOffset;
            primary = pPrimary;
            Draw();
        }

        public void Draw()
        {
            // Replaces the field's initial value of 4 before use, so the last of the 30 rows lies
            // 29 × 30 = 870 units from the first.
            separation = 30;
            float Y = 0f;
            for (int index = 0; index < 30; index++)
            {
                PPath p = drawLightSet();
                // Rows grow toward negative Y on the primary side and toward positive Y on the
                // other side, so after the node shift below each set runs from its end toward the
                // middle.
                if (primary)
                    p.OffsetBy(0f, -Y);
                else
                    p.OffsetBy(0f, Y);
                this.AddChild(p);
                Y += separation;
            }

            // Example: length 1000, primaryOffset 0 and setBack 2.5 shift the node by 502.5, so
            // the primary rows span Y 502.5 down to −367.5.
            if (primary)
                this.OffsetBy(0f, length / 2f - primaryOffset + setBack);
            else
                this.OffsetBy(0f, -(length / 2f - secondaryOffset + setBack));
        }

        /// <summary>
        /// Places three white lights on each side at x = ±(width/2 − 2), ±(width/2 − 6) and
        /// ±(width/2 − 10); a width of 30 gives ±13, ±9 and ±5.
        /// </summary>
        private PPath drawLightSet()
        {
            PPath set = new PPath();

            SYRITIAGroundLight l = new SYRITIAGroundLight(Color.White, lightType);
            l.OffsetBy(-(width / 2f - 2f), 0f);
            set.AddChild(l);

            l = new SYRITIAGroundLight(Color.White, lightType);
            l.OffsetBy(-(width / 2f - 6f), 0f);
            set.AddChild(l);

            l = new SYRITIAGroundLight(Color.White, lightType);
            l.OffsetBy(-(width / 2f - 10f), 0f);
            set.AddChild(l);

            l = new SYRITIAGroundLight(Color.White, lightType);
            l.OffsetBy((width / 2f - 2f), 0f);
            set.AddChild(l);

            l = new SYRITIAGroundLight(Color.White, lightType);
            l.OffsetBy((width / 2f - 6f), 0f);
            set.AddChild(l);

            l = new SYRITIAGroundLight(Color.White, lightType);
            l.OffsetBy((width / 2f - 10f), 0f);
            set.AddChild(l);

            return set;
        }
    }
}
