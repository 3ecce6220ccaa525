using System;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// An exclusion rectangle on the map: its outline, ExcludeWidth by ExcludeHeight metres about
    /// its centre, north up.
    /// </summary>
    [Serializable]
    public class SYRITIAExclusionRectangle : SYRITIAShapeBase
    {
        private readonly ExclusionRectangle exclude;

        public SYRITIAExclusionRectangle(ExclusionRectangle pExclude)
        {
            sceneryObject = exclude = pExclude;
            displayName = exclude.Name;
            exclude.Tag = this;
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.ExclusionRectangle;
            G.Layers.AssignLayer(this);
        }

        public override string ShortName()
        {
            return "Exclusion Rectangle";
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            // As the point shapes: the earlier offset is reversed before the shape is drawn again.
            if (drawn) ReverseOffset();
            drawn = true;
            if (drawType != DrawType.Hidden)
            {
                AddRectangle(-(float)exclude.ExcludeWidth / 2, -(float)exclude.ExcludeHeight / 2, (float)exclude.ExcludeWidth, (float)exclude.ExcludeHeight);
                Brush = null;
                Pen = new Pen(G.ColorSettings.GetColor(drawType == DrawType.Selected ? SYRITIAColorType.SYRITIA_SELECTED_ITEM : SYRITIAColorType.EXCLUSION), 0);
            }
            SetOffset();
            InvalidatePaint();
        }
    }
}
