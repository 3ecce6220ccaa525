/*
 * Draws the outline of a parent shape's polygon as a separate edge shape that can be picked but
 * not dragged. The edge owns a bare SceneryBase whose Tag points back to it, and takes both of its
 * names from the parent. On a Normal draw it reads the parent's vertices and converts each one to
 * an XY offset. It then joins the points into a closed loop, using a pen whose color is adjusted
 * for night mode.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIAApronEdge : SYRITIAShapeBase
    {
        #region Members

        /// <summary>
        /// This is readonly and fixed from the constructor's color. A later change of G.Night only
        /// affects edges created after it.
        /// </summary>
        private readonly Color drawColor;

        #endregion

        #region Constructors

        public SYRITIAApronEdge(SYRITIAShapeBase pParent, Color pDrawColor)
        {
            // The scenery object only carries a Tag that leads back to this edge. Name and
            // ShortName come from the parent instead.
            sceneryObject = new SceneryBase {Tag = this};
            parent = pParent;
            // At night the given color is lightened. Otherwise it is darkened by a factor of 0.15.
            drawColor = G.Night ? ControlPaint.Light(pDrawColor) : ControlPaint.Dark(pDrawColor, 0.15f);
            Pickable = true;
            // The edge can never be dragged, so EndDrag below has nothing to do.
            isDraggable = false;
            shapeType = ShapeType.ApronEdge;
            G.Layers.AssignLayer(this);
        }

        #endregion

        #region Methods

        public override string Name()
        {
            return parent.Name();
        }

        public override string ShortName()
        {
            return parent.ShortName();
        }

        public override void EndDrag()
        {
        }

        /// <summary>
        /// This method is not an override, so it only runs when the caller holds an SYRITIAApronEdge
        /// reference. Only the Normal draw type adds lines. Every type still calls Repaint.
        /// </summary>
        public void Draw(DrawType drawType)
        {
            // base.Draw runs first for every draw type, before any lines are added.
            base.Draw(drawType);
            switch (drawType)
            {
                case DrawType.Normal:
                    // Each branch casts the parent's scenery object according to the parent's
                    // shape type. Any type other than CustomGroundPoly or ShapePoly is cast to
                    // AirportRecord.Apron, and that cast throws if the object is not one.
                    switch (parent.ShapeType)
                    {
                        case ShapeType.CustomGroundPoly:
                            var poly = (CustomGroundPoly) parent.SceneryObject;
                            // With fewer than two vertices the method returns at once. The pen is
                            // then not set and Repaint is not called.
                            if (poly.Items.Count < 2)
                                return;
                            var pcl = new PointF[poly.Items.Count];
                            int l0 = 0;
                            foreach (Vertex c in poly.Items)
                            {
                                pcl[l0] = CoordinateTransforms.CoordinatesToOffsetXY(c, FSEnvironment.CoordMathMethod);
                                l0++;
                            }

                            int j0 = poly.Items.Count - 1;
                            for (int k0 = 0; k0 < j0; k0++)
                                AddLine(pcl[k0].X, pcl[k0].Y, pcl[k0 + 1].X, pcl[k0 + 1].Y);

                            AddLine(pcl[j0].X, pcl[j0].Y, pcl[0].X, pcl[0].Y);

                            break;
                        case ShapeType.ShapePoly:
                            var shape = (ShapePoly) parent.SceneryObject;
                            if (shape.Items.Count < 2)
                                return;
                            var pss = new PointF[shape.Items.Count];
                            int j1 = 0;
                            foreach (Vertex c1 in shape.Items)
                            {
                                pss[j1] = CoordinateTransforms.CoordinatesToOffsetXY(c1, FSEnvironment.CoordMathMethod);
                                j1++;
                            }

                            int i1 = shape.Items.Count - 1;
                            for (int ab = 0; ab < i1; ab++)
                                AddLine(pss[ab].X, pss[ab].Y, pss[ab + 1].X, pss[ab + 1].Y);

                            AddLine(pss[i1].X, pss[i1].Y, pss[0].X, pss[0].Y);
                            break;
                        default:
                            var a = (AirportRecord.Apron) parent.SceneryObject;
                            if (a.Items.Count < 2)
                                return;
                            var psl = new PointF[a.Items.Count];
                            int il = 0;
                            foreach (Vertex spl in a.Items)
                            {
                                psl[il] = CoordinateTransforms.CoordinatesToOffsetXY(spl,
                                                                                     FSEnvironment.CoordMathMethod);
                                il++;
                            }

                            int k = a.Items.Count - 1;
                            for (int j = 0; j < k; j++)
                                AddLine(psl[j].X, psl[j].Y, psl[j + 1].X, psl[j + 1].Y);

                            AddLine(psl[k].X, psl[k].Y, psl[0].X, psl[0].Y);
                            break;
                    }
                    // The pen width is half the global vertex size. Brush is cleared so the
                    // outline is drawn unfilled.
                    Pen = new Pen(drawColor, G.VertexSize/2);
                    Brush = null;
                    break;
            }

            Repaint();
        }

        #endregion
    }
}
