/*
 * Describes one detected problem: a fault type label, the shape involved, a description and
 * optionally the scenery object. ToString turns it into a fixed layout of text lines. The two
 * filled constructors replace a null shape, and in the four-argument form a null scenery object,
 * with new empty instances, while the parameterless one leaves every property null.
 * FaultSettingEventArgs carries two distances and a flag as public fields.
 */
#region Using

using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.ObjectProperties;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using AMS.Profile;
using System;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;

#endregion


namespace WelnoVex.AirportDesignEditor.Helpers
{
    public class SYRITIAFault
    {
        /// <summary>
        /// A null shape is replaced with a new empty SYRITIAShapeBase, so CurrentShape is never null
        /// after this constructor; SceneryObject stays null here.
        /// </summary>
        public SYRITIAFault(string faultType, SYRITIAShapeBase currentShape, string description)
        {
            if (currentShape == null)
                currentShape = new SYRITIAShapeBase();

            FaultType = faultType;
            CurrentShape = currentShape;
            Description = description;
        }

        /// <summary>
        /// Always prints six lines, header first: a null FaultType, shape or scenery object gets
        /// placeholder text, and a null Description gives an empty line, so the line count never
        /// changes.
        /// </summary>
        public override string ToString()
        {
            var buffer = new StringBuilder();

            buffer.AppendLine("Fault");
            buffer.AppendLine(FaultType ?? "Fault Type is null");
            buffer.AppendLine(CurrentShape == null ? "Shape is null" : CurrentShape.ShapeType.ToString());
            buffer.AppendLine(Description);
            buffer.AppendLine(SceneryObject == null ? "Scenery Object is Null" : SceneryObject.Type.ToString());
            
            return buffer.ToString();
        }

        /// <summary>
        /// Unlike the three-argument constructor, this one also replaces a null scenery object, so
        /// CurrentShape and SceneryObject are both non-null afterwards.
        /// </summary>
        public SYRITIAFault(string faultType, SYRITIAShapeBase currentShape, string description, SceneryBase sceneryObject)
        {
            if (currentShape == null)
                currentShape = new SYRITIAShapeBase();

            if (sceneryObject == null)
                sceneryObject = new SceneryBase();

            FaultType = faultType;
            CurrentShape = currentShape;
            Description = description;
            SceneryObject = sceneryObject;
        }

        /// <summary>
        /// Leaves all four properties null; ToString still works, since it handles each null.
        /// </summary>
        public SYRITIAFault()
        {
        }

        public SYRITIAShapeBase CurrentShape { get; set; }

        public string Description { get; set; }

        public string FaultType { get; set; }

        public SceneryBase SceneryObject { get; set; }
    }

    public class FaultSettingEventArgs : EventArgs
    {
        public float OverlapDistance;
        public float OpenLinkDistance;
        public bool IgnoreParallels;
    }
}
