namespace WelnoVex.Flightsim.Scenery.SceneryObject
{
    /// <summary>
    /// The base of every object that a scenery file holds; the plug-in contract passes objects
    /// as this type. Its members come in with the model.
    /// </summary>
    public class SceneryBase
    {
    }
}
