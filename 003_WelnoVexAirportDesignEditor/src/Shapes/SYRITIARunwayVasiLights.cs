/*
 * Builds the Piccolo node that shows one VASI, PAPI or similar light installation, placed
 * according to a VasiLocation. The constructor copies the type and spacing from a
 * SceneryElement.Vasi, converting feet to meters when DefinedUnits is in meters, and then calls
 * Draw. Draw builds a fresh lightSet by dispatching on the VasiType to one draw method. Each draw
 * method places SYRITIAGroundLight or SYRITIAGroundStrobe nodes in lightSet's coordinates, several
 * of them through lightGroup, which lays out horizontal bars. Finally Draw moves the whole node by
 * the element's X and Z bias, with the signs chosen by the location.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using UMD.HCIL.Piccolo.Nodes;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery;
using WelnoVex.Flightsim.Common;
using SceneryElement = WelnoVex.Flightsim.Scenery.SceneryElement;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Util;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    public class SYRITIARunwayVasiLights : PPath
    {
        /// <summary>
        /// Colour scheme for one lightGroup bar: all white, all red, or split at count / 2, with
        /// the first-named colour on the lights nearest the group origin.
        /// </summary>
        private enum lightPattern
        {
            White,
            Red,
            WhiteRed,
            RedWhite
        }

        /// <summary>
        /// Holds every light of the current layout. Draw replaces it on each call and adds it as
        /// this node's only child, so drawTvasi's rotation turns the lights but not the bias offset
        /// applied to this node.
        /// </summary>
        private PPath lightSet;
        private VasiLocation location;
        /// <summary>
        /// Distance along Y between light rows, taken from the element and already in display units
        /// after the constructor's conversion.
        /// </summary>
        private float spacing;
        private VasiType type;
        /// <summary>
        /// Passed only to the single lights of drawVasi21 and drawVasi31; lightGroup and drawTvasi
        /// always use MIRL.
        /// </summary>
        private RunwayLightType lightType = RunwayLightType.MIRL;
        /// <summary>
        /// Kept so that Draw can read BiasX and BiasZ on every call.
        /// </summary>
        private SceneryElement.Vasi vasi;

        public SYRITIARunwayVasiLights(SceneryElement.Vasi pVasi, VasiLocation pLocation)
        {
            type = pVasi.VasiType;
            spacing = (float)pVasi.Spacing;

            // 3.28084 is the number of feet in a meter, so a spacing of 500 becomes about 152.4
            // when the editor works in meters.
            if (DefinedUnits.Dimension == DimensionUnits.Meters)
            {
                spacing = spacing / 3.28084f;
            }
            vasi = pVasi;
            location = pLocation;
            Draw();
        }

        public void Draw()
        {
            // Clears the path geometry and the children, so lights from an earlier call are
            // dropped before lightSet is rebuilt.
            this.Reset();
            this.RemoveAllChildren();

            lightSet = new PPath();

            // Exactly one draw method runs for each listed type. None falls back to the two-light
            // PAPI layout, and a type not listed leaves lightSet empty.
            switch (type)
            {
                case VasiType.VASI_2_1:
                    drawVasi21();
                    break;

                case VasiType.VASI_3_1:
                    drawVasi31();
                    break;

                case VasiType.VASI_2_2:
                    drawVasi22();
                    break;

                case VasiType.VASI_3_2:
                    drawVasi32();
                    break;

                case VasiType.VASI_2_3:
                    drawVasi23();
                    break;

                case VasiType.VASI_3_3:
                    drawVasi33();
                    break;

                case VasiType.PAPI_2:
                    drawPapi2();
                    break;

                case VasiType.PAPI_4:
                    drawPapi4();
                    break;

                case VasiType.Tricolor:
                    drawTricolor();
                    break;

                case VasiType.PVASI:
                    drawPvasi();
                    break;

                case VasiType.TVASI:
                    drawTvasi();
                    break;

                case VasiType.Ball:
                    drawBall();
                    break;

                case VasiType.None:
                    drawPapi2();
                    break;
            }

            this.AddChild(lightSet);

            // The bias is read from the retained element and converted the same way as spacing.
            float XBias = (float)vasi.BiasX;
            float ZBias = (float)vasi.BiasZ;

            if (DefinedUnits.Dimension == DimensionUnits.Meters)
            {
                XBias = XBias / 3.28084f;
                ZBias = ZBias / 3.28084f;
            }

            // Left and Right share +Z and differ in the sign of X; the Oppsite locations negate
            // both values. Example: BiasX 100 and BiasZ 50 give (−100, 50) for Left and (100, −50)
            // for OppsiteLeft. Any other location value leaves the node where it is.
            switch (location)
            {
                case VasiLocation.Left:
                    this.OffsetBy(-XBias, ZBias);
                    break;

                case VasiLocation.Right:
                    this.OffsetBy(XBias, ZBias);
                    break;

                case VasiLocation.OppsiteLeft:
                    this.OffsetBy(XBias, -ZBias);
                    break;

                case VasiLocation.OppsiteRight:
                    this.OffsetBy(-XBias, -ZBias);
                    break;
            }
        }

        /// <summary>
        /// A single white strobe at the origin; drawPvasi builds the same thing.
        /// </summary>
        private void drawBall()
        {
            SYRITIAGroundStrobe light = new SYRITIAGroundStrobe(Color.White);
            lightSet.AddChild(light);
        }

        /// <summary>
        /// drawLeft is true for Left and OppsiteRight, so those bars extend toward negative X from
        /// the origin, while Right and OppsiteLeft extend toward positive X. With two lights and
        /// RedWhite, halfway is 1, so the red light sits at X 0 and the white light at ±9.144.
        /// </summary>
        private void drawPapi2()
        {
            lightSet.AddChild(lightGroup(2, lightPattern.RedWhite, (location != VasiLocation.OppsiteLeft) && (location != VasiLocation.Right)));
        }

        /// <summary>
        /// Four lights split at halfway 2: red at 0 and 9.144, white at 18.288 and 27.432, with the
        /// signs negative for the left-drawing locations.
        /// </summary>
        private void drawPapi4()
        {
            lightSet.AddChild(lightGroup(4, lightPattern.RedWhite, (location != VasiLocation.OppsiteLeft) && (location != VasiLocation.Right)));
        }

        private void drawPvasi()
        {
            SYRITIAGroundStrobe light = new SYRITIAGroundStrobe(Color.White);
            lightSet.AddChild(light);
        }

        /// <summary>
        /// A single LawnGreen light, built with the constructor that takes a float instead of a
        /// RunwayLightType.
        /// </summary>
        private void drawTricolor()
        {
            SYRITIAGroundLight light = new SYRITIAGroundLight(Color.LawnGreen, 2.5f);
            lightSet.AddChild(light);
        }

        /// <summary>
        /// Four white lights on one line at X 0, −6, −18 and −24, with a wider gap between the
        /// middle pair; these fixed distances use neither spacing nor the unit setting.
        /// </summary>
        private void drawTvasi()
        {
            SYRITIAGroundLight light = new SYRITIAGroundLight(Color.White, RunwayLightType.MIRL);
            lightSet.AddChild(light);

            light = new SYRITIAGroundLight(Color.White, RunwayLightType.MIRL);
            light.OffsetBy(-6f, 0f);
            lightSet.AddChild(light);

            light = new SYRITIAGroundLight(Color.White, RunwayLightType.MIRL);
            light.OffsetBy(-18f, 0f);
            lightSet.AddChild(light);

            light = new SYRITIAGroundLight(Color.White, RunwayLightType.MIRL);
            light.OffsetBy(-24f, 0f);
            lightSet.AddChild(light);

            // The rotation applies to lightSet as a whole, for the same two locations where the
            // PAPI bars are drawn toward positive X.
            if (location == VasiLocation.Right || location == VasiLocation.OppsiteLeft)
            {
                lightSet.RotateBy(180);
            }
        }

        /// <summary>
        /// Two single lights, spacing apart and centred on the origin. For Left and Right the white
        /// light is at +spacing/2 and the red one at −spacing/2; the opposite-end locations swap
        /// the signs. Example: a spacing of 152.4 puts them at ±76.2.
        /// </summary>
        private void drawVasi21()
        {
            if (location == VasiLocation.OppsiteLeft || location == VasiLocation.OppsiteRight)
            {
                SYRITIAGroundLight light = new SYRITIAGroundLight(Color.White, lightType);
                lightSet.AddChild(light);
                // Adding the child before or after OffsetBy gives the same result, because the
                // offset changes the light's own transform.
                light.OffsetBy(0f, -spacing / 2f);

                light = new SYRITIAGroundLight(Color.Red, lightType);
                light.OffsetBy(0f, spacing / 2f);
                lightSet.AddChild(light);
            }
            else
            {
                SYRITIAGroundLight light = new SYRITIAGroundLight(Color.White, lightType);
                lightSet.AddChild(light);
                light.OffsetBy(0f, spacing / 2f);

                light = new SYRITIAGroundLight(Color.Red, lightType);
                light.OffsetBy(0f, -spacing / 2f);
                lightSet.AddChild(light);
            }
        }

        /// <summary>
        /// Two bars of two lights each: the white bar at +spacing/2 and the red bar at −spacing/2
        /// for Left and Right, with the signs flipped for the opposite-end locations. The drawLeft
        /// flag for each location matches drawPapi2.
        /// </summary>
        private void drawVasi22()
        {
            PPath vl;

            switch (location)
            {
                case VasiLocation.Left:
                    vl = lightGroup(2, lightPattern.White, true);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, spacing / 2f);

                    vl = lightGroup(2, lightPattern.Red, true);
                    vl.OffsetBy(0f, -spacing / 2f);
                    lightSet.AddChild(vl);

                    break;

                case VasiLocation.Right:
                    vl = lightGroup(2, lightPattern.White, false);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, spacing / 2f);

                    vl = lightGroup(2, lightPattern.Red, false);
                    vl.OffsetBy(0f, -spacing / 2f);
                    lightSet.AddChild(vl);
                    break;

                case VasiLocation.OppsiteLeft:
                    vl = lightGroup(2, lightPattern.White, false);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, -spacing / 2f);

                    vl = lightGroup(2, lightPattern.Red, false);
                    vl.OffsetBy(0f, spacing / 2f);
                    lightSet.AddChild(vl);
                    break;

                case VasiLocation.OppsiteRight:
                    vl = lightGroup(2, lightPattern.White, true);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, -spacing / 2f);

                    vl = lightGroup(2, lightPattern.Red, true);
                    vl.OffsetBy(0f, spacing / 2f);
                    lightSet.AddChild(vl);
                    break;
            }
        }

        /// <summary>
        /// Same layout as drawVasi22 with three lights per bar, so each bar reaches 2 × 9.144 =
        /// 18.288 from its first light.
        /// </summary>
        private void drawVasi23()
        {
            PPath vl;

            switch (location)
            {
                case VasiLocation.Left:
                    vl = lightGroup(3, lightPattern.White, true);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, spacing / 2f);

                    vl = lightGroup(3, lightPattern.Red, true);
                    vl.OffsetBy(0f, -spacing / 2f);
                    lightSet.AddChild(vl);

                    break;

                case VasiLocation.Right:
                    vl = lightGroup(3, lightPattern.White, false);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, spacing / 2f);

                    vl = lightGroup(3, lightPattern.Red, false);
                    vl.OffsetBy(0f, -spacing / 2f);
                    lightSet.AddChild(vl);
                    break;

                case VasiLocation.OppsiteLeft:
                    vl = lightGroup(3, lightPattern.White, false);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, -spacing / 2f);

                    vl = lightGroup(3, lightPattern.Red, false);
                    vl.OffsetBy(0f, spacing / 2f);
                    lightSet.AddChild(vl);
                    break;

                case VasiLocation.OppsiteRight:
                    vl = lightGroup(3, lightPattern.White, true);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, -spacing / 2f);

                    vl = lightGroup(3, lightPattern.Red, true);
                    vl.OffsetBy(0f, spacing / 2f);
                    lightSet.AddChild(vl);
                    break;
            }
        }

        /// <summary>
        /// Three single lights along Y at 1.5, 0.5 and −0.5 times spacing, the upper two white and
        /// the lowest red; the opposite-end locations negate all three. The set is not centred:
        /// with a spacing of 100 the lights sit at 150, 50 and −50.
        /// </summary>
        private void drawVasi31()
        {
            if (location == VasiLocation.OppsiteLeft || location == VasiLocation.OppsiteRight)
            {
                SYRITIAGroundLight light = new SYRITIAGroundLight(Color.White, lightType);
                light.OffsetBy(0f, -spacing * 1.5f);
                lightSet.AddChild(light);

                light = new SYRITIAGroundLight(Color.White, lightType);
                light.OffsetBy(0f, -spacing / 2f);
                lightSet.AddChild(light);

                light = new SYRITIAGroundLight(Color.Red, lightType);
                light.OffsetBy(0f, spacing / 2f);
                lightSet.AddChild(light);
            }
            else
            {
                SYRITIAGroundLight light = new SYRITIAGroundLight(Color.White, lightType);
                light.OffsetBy(0f, spacing * 1.5f);
                lightSet.AddChild(light);

                light = new SYRITIAGroundLight(Color.White, lightType);
                light.OffsetBy(0f, spacing / 2f);
                lightSet.AddChild(light);

                light = new SYRITIAGroundLight(Color.Red, lightType);
                light.OffsetBy(0f, -spacing / 2f);
                lightSet.AddChild(light);
            }
        }

        /// <summary>
        /// Three two-light bars at 1.5, 0.5 and −0.5 times spacing, two white bars above one red
        /// bar, with the signs and drawLeft chosen per location as in drawVasi22.
        /// </summary>
        private void drawVasi32()
        {
            PPath vl;

            switch (location)
            {
                case VasiLocation.Left:
                    vl = lightGroup(2, lightPattern.White, true);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, spacing * 1.5f);

                    vl = lightGroup(2, lightPattern.White, true);
                    vl.OffsetBy(0f, spacing / 2f);
                    lightSet.AddChild(vl);

                    vl = lightGroup(2, lightPattern.Red, true);
                    vl.OffsetBy(0f, -spacing / 2f);
                    lightSet.AddChild(vl);
                    break;

                case VasiLocation.Right:
                    vl = lightGroup(2, lightPattern.White, false);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, spacing * 1.5f);

                    vl = lightGroup(2, lightPattern.White, false);
                    vl.OffsetBy(0f, spacing / 2f);
                    lightSet.AddChild(vl);

                    vl = lightGroup(2, lightPattern.Red, false);
                    vl.OffsetBy(0f, -spacing / 2f);
                    lightSet.AddChild(vl);
                    break;

                case VasiLocation.OppsiteLeft:
                    vl = lightGroup(2, lightPattern.White, false);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, -spacing * 1.5f);

                    vl = lightGroup(2, lightPattern.White, false);
                    vl.OffsetBy(0f, -spacing / 2f);
                    lightSet.AddChild(vl);

                    vl = lightGroup(2, lightPattern.Red, false);
                    vl.OffsetBy(0f, spacing / 2f);
                    lightSet.AddChild(vl);
                    break;

                case VasiLocation.OppsiteRight:
                    vl = lightGroup(2, lightPattern.White, true);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, -spacing * 1.5f);

                    vl = lightGroup(2, lightPattern.White, true);
                    vl.OffsetBy(0f, -spacing / 2f);
                    lightSet.AddChild(vl);

                    vl = lightGroup(2, lightPattern.Red, true);
                    vl.OffsetBy(0f, spacing / 2f);
                    lightSet.AddChild(vl);
                    break;
            }
        }

        /// <summary>
        /// Like drawVasi32, but the two white bars hold three lights each while the red bar holds
        /// two.
        /// </summary>
        private void drawVasi33()
        {
            PPath vl;

            switch (location)
            {
                case VasiLocation.Left:
                    vl = lightGroup(3, lightPattern.White, true);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, spacing * 1.5f);

                    vl = lightGroup(3, lightPattern.White, true);
                    vl.OffsetBy(0f, spacing / 2f);
                    lightSet.AddChild(vl);

                    vl = lightGroup(2, lightPattern.Red, true);
                    vl.OffsetBy(0f, -spacing / 2f);
                    lightSet.AddChild(vl);
                    break;

                case VasiLocation.Right:
                    vl = lightGroup(3, lightPattern.White, false);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, spacing * 1.5f);

                    vl = lightGroup(3, lightPattern.White, false);
                    vl.OffsetBy(0f, spacing / 2f);
                    lightSet.AddChild(vl);

                    vl = lightGroup(2, lightPattern.Red, false);
                    vl.OffsetBy(0f, -spacing / 2f);
                    lightSet.AddChild(vl);
                    break;

                case VasiLocation.OppsiteLeft:
                    vl = lightGroup(3, lightPattern.White, false);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, -spacing * 1.5f);

                    vl = lightGroup(3, lightPattern.White, false);
                    vl.OffsetBy(0f, -spacing / 2f);
                    lightSet.AddChild(vl);

                    vl = lightGroup(2, lightPattern.Red, false);
                    vl.OffsetBy(0f, spacing / 2f);
                    lightSet.AddChild(vl);
                    break;

                case VasiLocation.OppsiteRight:
                    vl = lightGroup(3, lightPattern.White, true);
                    lightSet.AddChild(vl);
                    vl.OffsetBy(0f, -spacing * 1.5f);

                    vl = lightGroup(3, lightPattern.White, true);
                    vl.OffsetBy(0f, -spacing / 2f);
                    lightSet.AddChild(vl);

                    vl = lightGroup(2, lightPattern.Red, true);
                    vl.OffsetBy(0f, spacing / 2f);
                    lightSet.AddChild(vl);
                    break;
            }
        }

        /// <summary>
        /// Lays out count lights of one pattern along X, starting at the group's origin and
        /// stepping 9.144 toward negative X when drawLeft is true and toward positive X otherwise.
        /// The caller positions the returned group along Y. A count of zero yields an empty group.
        /// </summary>
        private PPath lightGroup(int count, lightPattern pattern, bool drawLeft)
        {
            PPath group = new PPath();
            // This local hides the spacing field and is fixed, so the bar length follows neither
            // DefinedUnits nor the element's Spacing.
            float spacing = 9.144f; //30 feet
            float offset = drawLeft ? -spacing : spacing;
            // Integer division: for the split patterns, a count of 2 gives one light of each
            // colour, and a count of 3 gives one light of the first colour and two of the second.
            int halfway = count / 2;
            float X = 0f;

            switch (pattern)
            {
                case lightPattern.White:
                    for (int i = 0; i < count; i++)
                    {
                        SYRITIAGroundLight l = new SYRITIAGroundLight(Color.White, RunwayLightType.MIRL);
                        l.OffsetBy(X, 0f);
                        group.AddChild(l);
                        X += offset;
                    }
                    break;

                case lightPattern.Red:
                    for (int i = 0; i < count; i++)
                    {
                        SYRITIAGroundLight l = new SYRITIAGroundLight(Color.Red, RunwayLightType.MIRL);
                        l.OffsetBy(X, 0f);
                        group.AddChild(l);
                        X += offset;
                    }
                    break;

                case lightPattern.WhiteRed:
                    for (int i = 0; i < count; i++)
                    {
                        Color c = i < halfway ? Color.White : Color.Red;
                        SYRITIAGroundLight l = new SYRITIAGroundLight(c, RunwayLightType.MIRL);
                        l.OffsetBy(X, 0f);
                        group.AddChild(l);
                        X += offset;
                    }
                    break;

                case lightPattern.RedWhite:
                    for (int i = 0; i < count; i++)
                    {
                        Color c = i < halfway ? Color.Red : Color.White;
                        SYRITIAGroundLight l = new SYRITIAGroundLight(c, RunwayLightType.MIRL);
                        l.OffsetBy(X, 0f);
                        group.AddChild(l);
                        X += offset;
                    }
                    break;
            }

            return group;
        }
    }
}
