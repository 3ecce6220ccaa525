using UMD.HCIL.Piccolo.Event;
using WelnoVex.AirportDesignEditor.Shapes;

namespace WelnoVex.AirportDesignEditor.Interfaces
{
    /// <summary>A shape drawn through vertices that the user may delete one by one, or add to with Ctrl+Click on an edge.</summary>
    public interface IVertexBasedShape
    {
        SYRITIAShapeBase DeleteVertex(SYRITIAVertex syritiaVertex);

        void InsertVertex(SYRITIAEdge edge, PInputEventArgs e);
    }
}
