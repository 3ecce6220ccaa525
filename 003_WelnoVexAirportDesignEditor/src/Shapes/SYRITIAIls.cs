/*
 * Shows an ILS localiser (a Vor) as a draggable arrow shape, rotated to the localiser heading and
 * scaled up twenty times when the editor is in Approach design mode. The label text marks orphan
 * localisers, and orphans also get a gray outline in place of the normal styling. When the heading
 * changes, Draw also redraws every shape attached to the localiser's items, so shapes that read
 * this heading (such as SYRITIAGlideSlope) follow it. Undo and redo pass through to the Vor first
 * and then move currentState between the shape's stacks.
 */
using System;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /*
     * An ILS localiser (extends SYRITIAShapeBase)
     */
    [Serializable]
    public class SYRITIAIls : SYRITIAShapeBase
    {

        #region Variables

        /// <summary>
        /// The same Vor as sceneryObject. Heading, ident, frequency and the orphan flag are read
        /// from it.
        /// </summary>
        private Vor ils;
        private SYRITIAIls currentState;

        #endregion

        #region Constructor(s)

        public SYRITIAIls(Vor pIls)
        {
            sceneryObject = pIls;
            ils = pIls;
            displayName = pIls.Name;
            // Lets other code find this shape from the Vor through Tag.
            pIls.Tag = this;
            initialize();
        }

        private void initialize()
        {
            // The first Draw skips undoing a rotation and offset that were never applied.
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.Ils;
            G.Layers.AssignLayer(this);
        }

        #endregion

        #region Methods

        public override void Do(bool cascade)
        {
            ils.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        /// <summary>
        /// Calls on an empty undo stack are ignored, so the Vor and the shape stay in step.
        /// </summary>
        public override void Undo(bool cascade)
        {
            if (undoStack.Count > 0)
            {
                ils.Undo(true);
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIAIls)(undoStack.Pop());
                RestoreState();
            }
        }

        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                ils.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIAIls)(redoStack.Pop());
                RestoreState();
            }
        }

        public override void SaveState()
        {

        }

        public override void RestoreState()
        {

        }

        public override string Name()
        {
            // The runway text is pulled from the Vor name with NthField, split on spaces.
            string rwy = ils.VorName.NthField(" ", 999);
            string n = string.Empty;
            // Orphan labels put the runway in brackets and leave out the heading line.
            if (ils.IlsIsOrphan)
            {
                n = "ORPHAN\r\nILS Localizer\r\n"
                        + "Ident: " + ils.Ident + "\r\n"
                        + "[Runway: " + rwy + "]\r\nFreq: " +
                        ils.Frequency.ToString("###.##MHz");
            }
            else
            {
                // The heading uses "000.0000", so 45.5 shows as "045.5000" and 270 as "270.0000".
                n = "ILS Localizer\r\n"
                        + "Ident: " + ils.Ident + "\r\n"
                        + "Runway: " + rwy + "\r\nFreq: " +
                        ils.Frequency.ToString("###.##MHz") +
                        "\r\nHeading: " + ils.Heading.ToString("000.0000");
            }
            return n;
        }

        public override string ShortName()
        {
            string rwy = ils.VorName.NthField(" ", 999);
            return "ILS Loc" + ils.Ident + rwy;
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            if (drawn)
            {
                // Takes the previous rotation back off before the redraw. RotateBy is relative, so
                // leaving it in place would add the new heading on top of the old one.
                this.RotateBy(-(currentHeading));
                ReverseOffset();
            }
            drawn = true;
            doDrawing(drawType);
            SetOffset();
            // Compared before currentHeading is updated below. This detects a real heading change
            // since the last Draw.
            if (currentHeading != ils.Heading)
            {
                // Each item that has a shape in Tag is redrawn in Normal mode, whatever its
                // current selection state.
                foreach (SceneryBase s in ils.Items)
                {
                    if (s.Tag != null)
                    {
                        SYRITIAShapeBase sb = (SYRITIAShapeBase)s.Tag;
                        sb.Draw(DrawType.Normal);
                    }
                }
            }
            // Saved so the next Draw can undo exactly this rotation.
            currentHeading = (float)(ils.Heading);
            this.RotateBy(currentHeading);
            Repaint();
        }

        private void doDrawing(DrawType drawType)
        {
            // The arrow has half-width w, notch depth t and tail length b. In Approach mode they
            // become 400, 7400 and 8000.
            float w = 20;
            float t = 370;
            float b = 400;
            if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Approach)
            {
                w = w * 20;
                t = t * 20;
                b = b * 20;
            }
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    // Points (0,0), (-w,b), (0,t), (w,b) give an arrowhead at the origin with a
                    // notch cut into its tail: with airport sizes, 40 wide and 400 long with the
                    // notch at 370.
                    PointF[] p = new PointF[4];
                    p[0].X = 0;
                    p[0].Y = 0;
                    p[1].X = -w;
                    p[1].Y = b;
                    p[2].X = 0;
                    p[2].Y = t;
                    p[3].X = w;
                    p[3].Y = b;
                    AddPolygon(p);
                    if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Airport)
                    {
                        SetColors();
                    }
                    else
                    {
                        // In Approach mode the arrow is drawn only as a thick pale green outline,
                        // and the ident label is added as a child.
                        addApproachModeData();
                        Brush = Brushes.Transparent;
                        Pen = new Pen(Brushes.PaleGreen, 10);
                    }
                    // Runs after the mode styling, so an orphan always ends up unfilled with a
                    // thin gray outline in either mode.
                    if (ils.IlsIsOrphan)
                    {
                        Brush = null;
                        Pen = new Pen(Brushes.Gray, 1.0F);
                    }
                    break;
                case DrawType.Selected:
                    PointF[] p1 = new PointF[4];
                    p1[0].X = 0;
                    p1[0].Y = 0;
                    p1[1].X = -w;
                    p1[1].Y = b;
                    p1[2].X = 0;
                    p1[2].Y = t;
                    p1[3].X = w;
                    p1[3].Y = b;
                    AddPolygon(p1);
                    // Selection styling does not check the orphan flag, so a selected orphan is
                    // filled like any other selected localiser.
                    if (sceneryObject.LockStatus == LockStatus.Locked)
                    {
                        this.Brush = Helpers.DrawingHelper.SYRITIALockedItemBrush;
                    }
                    else
                    {
                        this.Brush = Helpers.DrawingHelper.SYRITIASelectedItemBrush;
                    }
                    Pen = null;
                    if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Approach)
                    {
                        addApproachModeData();
                    }
                    break;
                case DrawType.Night:
                    break;
            }
        }

        public override void SetColors()
        {
            SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.NAVAID_ILS), G.Night, G.NightDarkenFactor);
            this.Pen = null;
        }

        private void addApproachModeData()
        {
            // The 150-point font is sized for the twentyfold Approach scale, the only mode that
            // calls this method.
            PText t = new PText
            {
                Text = ils.Ident,
                Brush = null,
                Font = new Font("Arial", 150F),
                TextBrush = Brushes.PaleGreen
            };
            t.SetOffset(100, -100);
            // Rotated by the negative of currentHeading. When doDrawing runs, that field still
            // holds the heading from the previous Draw, or its initial value on the first one.
            t.RotateBy(-(currentHeading));
            this.AddChild(t);
        }

        #endregion
    }
}
