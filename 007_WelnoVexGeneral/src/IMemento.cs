using System;

namespace WelnoVex.General
{
    /// <summary>
    /// Undo snapshot: State holds the data, Action names what produced it.
    /// </summary>
    public interface IMemento
    {

        // Associate an action with appropriate data

        Object State { get; set; }
        String Action { get; set;}
    }
}
