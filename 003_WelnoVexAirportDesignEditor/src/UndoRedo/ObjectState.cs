using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor.UndoRedo
{
    /// <summary>
    /// One shape's part in an undo step. An update was recorded by the shape's Do before the
    /// change and is undone by its Undo; an added or deleted shape is taken out of, or put back
    /// into, its object's parent and the map.
    /// </summary>
    public class ObjectState
    {
        private readonly SceneryBase owner;

        public ObjectState(SYRITIAShapeBase shape, SYRITIAStateType stateType)
        {
            Shape = shape;
            StateType = stateType;
            owner = shape?.SceneryObject?.Parent;
        }

        public SYRITIAShapeBase Shape { get; }

        public SYRITIAStateType StateType { get; }

        public void Undo()
        {
            switch (StateType)
            {
                case SYRITIAStateType.Update: Shape.Undo(true); Shape.Draw(Shape.LastState); break;
                case SYRITIAStateType.Add: remove(); break;
                case SYRITIAStateType.Delete: restore(); break;
            }
        }

        public void Redo()
        {
            switch (StateType)
            {
                case SYRITIAStateType.Update: Shape.Redo(true); Shape.Draw(Shape.LastState); break;
                case SYRITIAStateType.Add: restore(); break;
                case SYRITIAStateType.Delete: remove(); break;
            }
        }

        private void remove()
        {
            var item = Shape.SceneryObject;
            if (item?.Parent != null) item.Parent.RemoveItem(item);
            G.Selection.Remove(Shape);
            G.Layers.RemoveShapeFromLayer(Shape);
        }

        private void restore()
        {
            var item = Shape.SceneryObject;
            if (item != null && owner != null && !owner.Items.Contains(item))
            {
                owner.Items.Add(item);
                item.Parent = owner;
            }
            G.Layers.AssignLayer(Shape);
        }
    }
}
