using System;
using System.Drawing.Drawing2D;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Util;
using UMD.HCIL.PiccoloX.Handles;
using UMD.HCIL.PiccoloX.Util;


namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// Canvas node for an approach leg or DME arc; it cannot be dragged and has no draw properties.
    /// </summary>
    [Serializable]
    public class SYRITIAApproachElement : SYRITIAShapeBase
    {
        private double alpha;
        private double length;
        private FSPoint end;
        private FSPoint start;
        /// <summary>
        /// Leg-type codes grouped by how each would be drawn, separated by hyphens.
        /// </summary>
        private string lineDraw = "TF-DF-CF-";
        private string noDraw = "IF-";
        private string shapeDraw = "PI-HF-HA-HM-";
        private string arcDraw = "RF";
        private string calcLineDraw = "CA-FA-FC-VA";
        private string unknownDraw = "CI-CD-FD-VI-FM-VR-AF-VD-VM-CR";

        public SYRITIAApproachElement()
        {
        }

        public SYRITIAApproachElement(SceneryBase approachElement, FSPoint startPosition)
        {
            sceneryObject = approachElement;
            approachElement.Tag = this;
            start = startPosition;
            drawn = false;
            IsDraggable = false;
            hasDrawProperties = false;
            shapeType = ShapeType.ApproachElement;
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            // DME arcs are drawn apart from all other legs; anything else is cast to Leg, so a
            // non-Leg object of another type would fail the cast.
            if (sceneryObject.Type == SceneryObjectType.ILSDmeArc)
                drawDmeArc();
            else
                drawLeg();
        }

        private void drawLeg()
        {
            Leg leg = (Leg) sceneryObject;
        }

        private void drawDmeArc()
        {
            DMEArc dmeArc = (DMEArc) sceneryObject;
        }


        public override string Name()
        {
            // An empty name is returned for both Name and ShortName.
            return string.Empty;
        }

        public override string ShortName()
        {
            return string.Empty;
        }
    }
}
