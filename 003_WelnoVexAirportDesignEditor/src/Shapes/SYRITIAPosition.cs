/*
 * Marks a fixed, non-draggable point. It wraps the given position in a new SceneryBase and moves
 * the node to that point when it is built.
 */
using System;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIAPosition : SYRITIAShapeBase
    {
        #region Members

        private string name;
        #endregion

        #region Constructors

        public SYRITIAPosition(FSPoint position, string name)
        {
            sceneryObject = new Flightsim.Scenery.SceneryObject.SceneryBase();
            sceneryObject.Position = position;
            sceneryObject.Name = name;
            this.name = name;
            IsDraggable = false;
            shapeType = ShapeType.Position;
            // The field is overwritten here, so Name always returns "Position". The caller's name
            // is kept only on the scenery object.
            this.name = "Position";
            Draw(DrawType.Normal);
        }

        #endregion

        #region Properties

        #endregion

        #region Methods

        public override string Name()
        {
            return name;
        }

        public override void Draw(DrawType drawType)
        {
            // Every draw type only sets the offset; nothing is drawn.
            SetOffset();
        }

        #endregion
    }
}
