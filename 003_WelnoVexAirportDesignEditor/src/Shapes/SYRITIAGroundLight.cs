/*
 * Draws one filled round ground light as a Piccolo path centred on the node origin. The radius
 * comes either from a runway light type or from a size passed in directly. Both constructors store
 * the colour and size and then call Draw, which fills the circle with no outline and keeps its
 * full colour at night.
 */
using System.Drawing;
using WelnoVex.Flightsim.Enumerations;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    public class SYRITIAGroundLight : PPath
    {
        private Color lightColor;
        /// <summary>
        /// Readonly, so it can be changed only here or in a constructor.
        /// </summary>
        private readonly float lightSize = 0.75f;

        #region Constructors

        public SYRITIAGroundLight(Color pColor, RunwayLightType pLightType)
        {
            lightColor = pColor;
            // Any light type without a case here keeps the 0.75 default.
            switch (pLightType)
            {
                case RunwayLightType.Huge:
                lightSize = 1.0f;
                break;

                case RunwayLightType.Regular:
                lightSize = 0.75f;
                break;

                case RunwayLightType.Small:
                lightSize = 0.375f;
                break;

                case RunwayLightType.Xhuge:
                lightSize = 1.25f;
                break;
            }

            Draw();
        }

        public SYRITIAGroundLight(Color pColor, float pSize)
        {
            lightColor = pColor;
            lightSize = pSize;

            Draw();
        }

        #endregion

        #region Methods

        public void Draw()
        {
            BrushColor = lightColor;
            DimColorsAtNight = false;
            Pen = null;

            // The bounding box runs from -lightSize to +lightSize on both axes, so Small (0.375)
            // gives a circle 0.75 units across.
            AddEllipse(-lightSize, -lightSize, (lightSize * 2.0f), (lightSize * 2.0f));
        }

        #endregion

        #region Properties

        /// <summary>
        /// Setting this only stores the colour; the brush changes the next time Draw runs.
        /// </summary>
        public Color LightColor
        {
            set { lightColor = value; }
        }        

        #endregion
    }
}
