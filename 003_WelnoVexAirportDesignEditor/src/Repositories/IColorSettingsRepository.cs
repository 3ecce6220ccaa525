using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;

namespace WelnoVex.AirportDesignEditor.Repositories
{
    /// <summary>The colours the map draws each kind of object with.</summary>
    public interface IColorSettingsRepository
    {
        Color GetColor(SYRITIAColorType colorType);
    }
}
