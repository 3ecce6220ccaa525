using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using UMD.HCIL.Piccolo.Event;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// Undo and redo history for an object group; drawing and drag ending are passed on to each
    /// shape in items.
    /// </summary>
    [System.Serializable]
    public class SYRITIAGroup : SYRITIAShapeBase
    {
        private SYRITIAGroup currentState;

        private ObjectGroup objectGroup;



        public SYRITIAGroup()
        {

        }

        // constructor
        public SYRITIAGroup(ObjectGroup pObjectGroup)
        {
            sceneryObject = pObjectGroup;
            objectGroup = pObjectGroup;
            // Back-reference from the scenery object to this shape.
            objectGroup.Tag = this;

            drawn = false;
            IsDraggable = true;

            // set the shape type
            shapeType = ShapeType.Group;

            // draw it
            Draw(DrawType.Normal);
        }

        /// <summary>
        /// The object group records its own state first, and only then is this shape's state
        /// pushed. Any new action clears the redo history.
        /// </summary>
        public override void Do(bool cascade)
        {
            // do the subsidiary items
            objectGroup.Do(true);


            // save the restore state
            SaveState();

            // push to the undo stack
            undoStack.Push(currentState);

            // clea the redo stack
            redoStack.Clear();
        }

        public override void Undo(bool cascade)
        {
            // With an empty undo stack this does nothing, and the object group is not touched
            // either.
            if (undoStack.Count > 0)
            {
                // undo subsidiary items
                objectGroup.Undo(true);

                // save the restore state
                SaveState();

                // push the current states onto the redo stack
                redoStack.Push(currentState);

                // update the current state from the undo stack
                currentState = (SYRITIAGroup)undoStack.Pop();

                // restore the state
                RestoreState();
            }
        }

        /// <summary>
        /// Mirrors Undo. With an empty redo stack nothing happens, including on the object group.
        /// </summary>
        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                // redo subsidiary items
                objectGroup.Redo(true);

                // save the restore state
                SaveState();

                // push the current states onto the undo stack
                undoStack.Push(currentState);

                // update the current state from the undo stack
                currentState = (SYRITIAGroup)redoStack.Pop();

                // restore the state
                RestoreState();
            }
        }

        public override void SaveState()
        {
        }

        public override void RestoreState()
        {
        }

        /// <summary>
        /// set the tool tip
        /// </summary>
        public override string Name()
        {
            // add the group description
            string s = "Group";

            // return the string
            return s;
        }

        public override string ShortName()
        {
            return "Group";
        }

        /// <summary>
        /// This shape draws nothing itself. Each item draws in the same draw type.
        /// </summary>
        public override void Draw(DrawType drawType)
        {
            // draw each element
            foreach (SYRITIAShapeBase shape in items)
            {
                shape.Draw(drawType);
            }
        }

        /// <summary>
        /// Ends the drag on every item so that all members finish moving together.
        /// </summary>
        public override void EndDrag()
        {
            foreach (SYRITIAShapeBase shape in items)
            {
                shape.EndDrag();
            }
        }

   
    }
}
