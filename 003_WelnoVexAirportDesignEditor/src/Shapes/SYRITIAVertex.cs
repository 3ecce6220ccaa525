/*
 * Shows one vertex of a vertex-based shape as a small square and links it to its scenery Vertex
 * through the vertex's Tag. Draw undoes the previous offset, adds a square whose size and colours
 * depend on the draw type, then sets the offset again and repaints. Name and ShortName report the
 * vertex index as three digits, and the long form adds key hints.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Nodes;
using Point=System.Drawing.Point;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// Our Vertex shape
    /// </summary>
    [Serializable]
    public class SYRITIAVertex : SYRITIAShapeBase
    {

        #region Internal Methods

        /// <summary>
        /// Initialize the shape with specific vertex data set from the SceneryObject argument.
        /// </summary>
        /// <param name="pVertex">A vertex object to exhibit defaults for this shape.</param>
        public SYRITIAVertex(Vertex pVertex)
        {
            sceneryObject = pVertex;
            vertex = pVertex;
            // Back link for parent shapes, which cast each item's Tag to SYRITIAVertex.
            pVertex.Tag = this;
            drawn = false;
            IsDraggable = true;
            hasDrawProperties = true;
            shapeType = ShapeType.Vertex;
            displayName = pVertex.Name;
            G.Layers.AssignLayer(this);
        }

        // return the name of this shape
        public override string Name()
        {
            var results = new StringBuilder();
            // Index 7 gives "Vertex: 007"; an index of 1000 or more prints all its digits.
            results.AppendLine("Vertex: " + vertex.Index.ToString("000"));
            results.AppendLine();
            results.AppendLine("Z to decrease size");
            results.AppendLine("Shift+Z to increase size");
            results.AppendLine("Alt+Z to set default size");
            return results.ToString();
        }

        public override string ShortName()
        {
            return "Vertex: " + vertex.Index.ToString("000");
        }

        private PointF position;

        private Vertex vertex;

        public override void EndDrag()
        {
            // After a drag, the parent shape and this vertex are both selected again.
            base.EndDrag();
            parent.Selected(true);
            Selected(true);
        }

        /// <summary>
        /// This shape's position
        /// </summary>
        public PointF Position
        {
            get => position;
            set => position = value;
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            // The offset is reversed only when an earlier draw set it. The new square is then
            // built at the origin before SetOffset moves it.
            if (drawn)
                ReverseOffset();
            drawn = true;
            doDrawing(drawType);
            SetOffset();
            Repaint();
        }

        #endregion

        #region Internal Methods

        public int VertexIndex => vertex.Index;

        /// <summary>
        /// Carries out this vertex's drawing operations that are performed for all drawing options.
        /// </summary>
        /// <param name="drawType">The type of drawing operation being performed.</param>
        private void doDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:
                    // Hidden draws a transparent square 0.002 wide with no outline.
                    Brush = Brushes.Transparent;
                    float hidSize = 0.002f;
                    AddRectangle(-hidSize / 2, -hidSize / 2, hidSize, hidSize);
                    Pen = null;
                    break;
                case DrawType.Normal:
                    Brush = Brushes.LightGreen;
                    // Normal and Selected both draw a square of side G.VertexSize with an outline
                    // one fifth as wide; only the colours differ.
                    float size = G.VertexSize;
                    AddRectangle(-size/2, -size/2, size, size);
                    Pen = new Pen(Brushes.Green, G.VertexSize / 5);
                    break;
                case DrawType.Selected:
                    Brush = new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM)); 
                    float selSize = G.VertexSize; 
                    AddRectangle(-selSize / 2, -selSize / 2, selSize, selSize);
                    Pen = new Pen(Brushes.Orange, G.VertexSize/5);
                    break;
                // Night adds no geometry to the vertex.
                case DrawType.Night:
                    break;
            }
        }

        #endregion
    }
}
