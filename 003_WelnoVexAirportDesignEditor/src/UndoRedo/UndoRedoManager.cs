using System.Collections.Generic;

namespace WelnoVex.AirportDesignEditor.UndoRedo
{
    /// <summary>The undo and redo stacks of state groups; a new action empties the redo stack.</summary>
    public class UndoRedoManager
    {
        private readonly Stack<StateGroup> undoStack = new Stack<StateGroup>();
        private readonly Stack<StateGroup> redoStack = new Stack<StateGroup>();

        public bool CanUndo => undoStack.Count > 0;

        public bool CanRedo => redoStack.Count > 0;

        /// <summary>Records a finished action; an empty group is not an action.</summary>
        public void Do(StateGroup group)
        {
            if (group == null || group.Items.Count == 0) return;
            undoStack.Push(group);
            redoStack.Clear();
        }

        public void Undo()
        {
            if (!CanUndo) return;
            var group = undoStack.Pop();
            group.Undo();
            redoStack.Push(group);
        }

        public void Redo()
        {
            if (!CanRedo) return;
            var group = redoStack.Pop();
            group.Redo();
            undoStack.Push(group);
        }

        public void Clear()
        {
            undoStack.Clear();
            redoStack.Clear();
        }
    }
}
