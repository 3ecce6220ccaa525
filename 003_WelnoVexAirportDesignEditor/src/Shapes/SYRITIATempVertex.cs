using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;

namespace WelnoVex.AirportDesignEditor.Shapes
{

    /*
     * This object is placed on top of the transient edges and the the tunnel
     * vertex that is being dragged
     * 
     * It's only purpose is to make sure that the tunnel vertex is drawn correctly 
     * during and after the drag and not hidden by other shapes
     * 
     * When the tunneling operation has completed a new edge is created
     * 
     */
    [System.Serializable]
    public class SYRITIATempVertex : SYRITIAShapeBase
    {
        /// <summary>
        /// Position is only stored here. Draw does not read it.
        /// </summary>
        private System.Drawing.PointF position;

        public System.Drawing.PointF Position
        {
            get { return position; }
            set { position = value; }
        }

        private Vertex vertex;

        // constructor
        public SYRITIATempVertex(Vertex pVertex)
        {
            sceneryObject = pVertex;
            vertex = pVertex;
            // Back-reference so the vertex can find this temporary shape.
            pVertex.Tag = this;

            drawn = false;
            IsDraggable = true;

            // set the shape type
            shapeType = ShapeType.TempVertex;

            // set the tooltip
            displayName = vertex.Name;

            // add it to the layer
            G.Layers.AssignLayer(this);

        }

        public override void Draw(DrawType drawType)
        {
            // draw the item
            base.Draw(drawType);
            // On a redraw the previous offset is removed first, so that SetOffset does not add to
            // it again.
            if (drawn)
            {
                ReverseOffset();
            }
            drawn = true;

            doDrawing(drawType);

            // apply the offset
            SetOffset();

            // repaint to make it all nice and pretty
            Repaint();
        }


        public override void EndDrag()
        {
            // Ending the drag selects the parent and then this vertex, so the vertex stays visible
            // and selected after the move.
            base.EndDrag();
            parent.Selected(true);
            Selected(true);
        }

        private void doDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:
                    Brush = System.Drawing.Brushes.Transparent;
                    // Hidden still adds a tiny transparent square instead of nothing.
                    float hiddenSize = 0.002f;
                    AddRectangle(-hiddenSize / 2, -hiddenSize / 2, hiddenSize, hiddenSize);
                    Pen = null;

                    break;
                case DrawType.Normal:
                    Brush = System.Drawing.Brushes.LightGreen;

                    // Normal and Selected are both drawn at G.VertexSize. Only the fill and the
                    // outline differ.
                    float size = G.VertexSize;
                    AddRectangle(-size / 2, -size / 2, size, size);
                    Pen = new System.Drawing.Pen(System.Drawing.Brushes.Green, 0.25f);
                    break;
                case DrawType.Selected:
                    Brush = new System.Drawing.SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));

                    float selectedSize = G.VertexSize;
                    AddRectangle(-selectedSize / 2, -selectedSize / 2, selectedSize, selectedSize);
                    Pen = new System.Drawing.Pen(System.Drawing.Brushes.Orange, 0.5f);
                    break;
                case DrawType.Night:
                    break;
            }
        }
    }
}
