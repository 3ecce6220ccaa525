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
        /// <summary>The surface a taxi point or path draws on its own layer, which leaves and returns with it.</summary>
        private readonly SYRITIAShapeBase surface;
        /// <summary>Where the record stood among its parent's items, where it is put back.</summary>
        private readonly int index;

        public ObjectState(SYRITIAShapeBase shape, SYRITIAStateType stateType)
        {
            Shape = shape;
            StateType = stateType;
            owner = shape?.SceneryObject?.Parent;
            index = owner?.Items.IndexOf(shape.SceneryObject) ?? -1;
            surface = (SYRITIAShapeBase)(shape as SYRITIATaxipath)?.Surface ?? (shape as SYRITIATaxiPoint)?.Surface;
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
            if (surface != null) G.Layers.RemoveShapeFromLayer(surface);
            // An approach draws nothing itself; its legs leave and return with it.
            if (Shape.ShapeType == ShapeType.Approach) DrawingServices.ShapesOf(item).ForEach(G.Layers.RemoveShapeFromLayer);
        }

        private void restore()
        {
            var item = Shape.SceneryObject;
            if (item != null && owner != null && !owner.Items.Contains(item))
            {
                owner.Items.Insert(index < 0 || index > owner.Items.Count ? owner.Items.Count : index, item);
                item.Parent = owner;
            }
            if (surface != null) G.Layers.AssignLayer(surface);
            G.Layers.AssignLayer(Shape);
            if (Shape.ShapeType == ShapeType.Approach) DrawingServices.ShapesOf(item).ForEach(G.Layers.AssignLayer);
        }
    }
}
