#region Using"

using WelnoVex.Flightsim.Scenery.SceneryObject;

#endregion

namespace LanneDex
{
    /// <summary>
    /// Delegate allowing the plugin to inform the host that a record has been modified
    /// </summary>
    /// <param name="sceneryObject">the object added, deleted or modified</param>
    /// <param name="action">the action taken</param>
    public delegate void ProcessObjectDelegate(SceneryBase sceneryObject, Result action);
}
