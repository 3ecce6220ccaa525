namespace WelnoVex.Flightsim.Scenery.SceneryFile
{
    /// <summary>
    /// A scenery project: the file that the editor opens, saves and compiles, and that the
    /// plug-in host hands to each plug-in. Its contents come in with the model.
    /// </summary>
    public class SceneryFile
    {
    }
}
