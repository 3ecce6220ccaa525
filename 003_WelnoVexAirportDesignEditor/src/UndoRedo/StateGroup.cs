using System.Collections.Generic;

namespace WelnoVex.AirportDesignEditor.UndoRedo
{
    /// <summary>The object states that one user action changed: undone last first, redone in order.</summary>
    public class StateGroup
    {
        public List<ObjectState> Items { get; } = new List<ObjectState>();

        public void AddItem(ObjectState state)
        {
            Items.Add(state);
        }

        public void Undo()
        {
            for (int i = Items.Count - 1; i >= 0; i--) Items[i].Undo();
        }

        public void Redo()
        {
            foreach (var state in Items) state.Redo();
        }
    }
}
