using WelnoVex.AirportDesignEditor.Shapes;

namespace WelnoVex.AirportDesignEditor.Interfaces
{
    /// <summary>A shape drawn through vertices that the user may delete one by one.</summary>
    public interface IVertexBasedShape
    {
        SYRITIAShapeBase DeleteVertex(SYRITIAVertex syritiaVertex);
    }
}
