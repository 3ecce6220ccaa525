/*
 * Only names the VERTEXDRAWPROPERTIES settings section; any properties come from the base class.
 */
using System;

namespace WelnoVex.AirportDesignEditor.DrawProperties
{
    [Serializable()]
    public class VertexDrawProperties : SYRITIADrawPropertiesBase
    {
        public VertexDrawProperties() : base()
        {
            SectionName = "VERTEXDRAWPROPERTIES";
        }
    }
}
