using System.Drawing;
using UMD.HCIL.Piccolo;
using WelnoVex.AirportDesignEditor.Shapes;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>The map's drawing layers, as G.Layers offers them to the shapes and the main window.</summary>
    public interface IADELayerCollection
    {
        void Initialize();
        void ClearAll();
        void SetLayerOffsets(PointF offset);
        void AssignLayer(SYRITIAShapeBase shape);
        void RemoveShapeFromLayer(SYRITIAShapeBase shape);
        void ChangeLayer(SYRITIAShapeBase shape, int newLayerID);
        PLayer GetLayer(SYRITIAShapeBase shape);
    }
}
