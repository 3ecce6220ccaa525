namespace WelnoVex.AirportDesignEditor.Interfaces
{
    /// <summary>A custom ground shape, edited in the ground-polygon editor; true when the edit was confirmed.</summary>
    public interface ICustomGroundShape
    {
        bool EditProperties();
    }
}
