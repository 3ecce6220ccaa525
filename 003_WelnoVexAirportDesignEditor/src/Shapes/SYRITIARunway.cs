/*
 * Draws a Runway scenery object on the editor canvas as a Piccolo node and passes undo, redo and
 * drag events through to it. Draw builds everything in local coordinates centred on the origin,
 * with the runway's length along the Y axis, the primary end toward +Y and the secondary end
 * toward -Y. Once the shape is built, Draw offsets it and rotates it by the runway heading.
 * DrawRunway converts the runway's lengths into the float fields, and the markings and lights
 * helpers read those fields afterwards. A marking node is kept and cleared on each draw, while a
 * new lights node is created on every draw.
 */
using System;
using UMD.HCIL.Piccolo.Nodes;
using UMD.HCIL.Piccolo;
using System.Drawing;
using UMD.HCIL.PiccoloX.Nodes;
using System.Xml.Serialization;

using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Common;

using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Interfaces;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIARunway : SYRITIAShapeBase
    {
        /// <summary>
        /// The same object is also stored in the inherited sceneryObject field, and its Tag points
        /// back to this shape.
        /// </summary>
        private readonly Runway runway;
        private SYRITIARunway currentState;

        /// <summary>
        /// Size of the filled rectangle: the length adds both overruns, and the width grows by 6%
        /// when edge pavement is on.
        /// </summary>
        private float drawWidth;
        private float drawLength;
        /// <summary>
        /// Runway width and length after unit conversion. Every marking and light position is
        /// measured from half of these values.
        /// </summary>
        private float runwayWidth;
        private float runwayLength;

        /// <summary>
        /// Threshold offsets and overrun (extension) lengths for each end, converted in DrawRunway
        /// and reused by the marking helpers.
        /// </summary>
        private float primaryOffsetLength;
        private float primaryOverrunLength;
        private float secondaryOffsetLength;
        private float secondaryOverrunLength;

        /// <summary>
        /// One node holds all painted markings. DrawMarkings empties it and refills it, so children
        /// never pile up across draws.
        /// </summary>
        private readonly PPath markings = new PPath();
        private readonly Brush markingsBrush = new SolidBrush(Color.White);
        private readonly Brush yellowMarkingsBrush = new SolidBrush(Color.Yellow);

        /// <summary>
        /// Parent node for all light shapes. Draw replaces it on each call.
        /// </summary>
        private PPath lights = new PPath();
        private float lightsPenWidth = 1f;

        private PPath tempRunway = new PPath();


        public SYRITIARunway()
        {
        }

        /// <summary>
        /// The runway's Tag points back to this shape, and the name is kept in displayName.
        /// </summary>
        public SYRITIARunway(Runway pRunway)
        {
            // The runway is stored twice, as the generic scenery object and as the typed Runway,
            // so base-class code and this class share one instance.
            this.sceneryObject = pRunway;
            this.runway = pRunway;
            displayName = pRunway.Name;
            pRunway.Tag = this;

            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.Runway;

            // Creates Markings and both approach-light records when they are missing, because the
            // drawing code reads them without null checks.
            CheckRunwayChildren();

            G.Layers.AssignLayer(this);
        }

        /// <summary>
        /// Applies the runway's own Do with cascade forced to true. It then pushes currentState
        /// onto the undo stack and clears the redo stack, so any new action drops the redo history.
        /// </summary>
        public override void Do(bool cascade)
        {
            runway.Do(true);

            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        /// <summary>
        /// Does nothing when the undo stack is empty. Otherwise the runway's Undo runs first, the
        /// current state moves onto the redo stack, and the popped state becomes current before
        /// RestoreState.
        /// </summary>
        public override void Undo(bool cascade)
        {
            if (undoStack.Count > 0)
            {
                runway.Undo(true);
                SaveState();
                redoStack.Push(currentState);

                currentState = (SYRITIARunway)undoStack.Pop();
                RestoreState();
            }
        }

        /// <summary>
        /// Mirrors Undo: the runway's Redo runs, the current state moves to the undo stack, and the
        /// state popped from the redo stack becomes current.
        /// </summary>
        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                runway.Redo(true);
                SaveState();
                undoStack.Push(currentState);

                currentState = (SYRITIARunway)redoStack.Pop();
                RestoreState();
            }
        }

        public override void SaveState()
        {
        }

        public override void RestoreState()
        {
        }

        /// <summary>
        /// Returns this shape's runway only when both end nodes of the taxi path lie on it, as
        /// tested by the runway's PointOnObject. Returns null for a null path or a missing node.
        /// </summary>
        public Runway PathOnRunway(SYRITIATaxipath syritiaPath)
        {
            if (syritiaPath == null) return null;

            // Check for path still initializing
            if (syritiaPath.StartNode == null) return null;
            if (syritiaPath.EndNode == null) return null;

            Runway returnRunway = null;
            // Both node objects are cast to TaxiwayPoint. A node holding any other scenery type
            // throws here instead of returning null.
            TaxiwayPoint startPoint = (TaxiwayPoint)syritiaPath.StartNode.SceneryObject;
            TaxiwayPoint endPoint = (TaxiwayPoint)syritiaPath.EndNode.SceneryObject;

            // Both ends must be on the runway. A path with only one end on it gives null.
            if (runway.PointOnObject(startPoint.Position) && runway.PointOnObject(endPoint.Position))
                returnRunway = runway;

            return returnRunway;
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);

            // On a second or later draw, the rotation applied at the end of the last draw is taken
            // back first. RotateBy adds to the existing transform, so skipping this would add the
            // heading again on each redraw.
            if (drawn)
            {
                RotateBy(-currentHeading);
                ReverseOffset();
            }

            drawn = true;

            // A fresh lights node is made on every draw, so lights from an earlier draw are never
            // reused. The approach, edge and VASI lights are then added in that order, once
            // DoDrawing has set the runway's length and width that they are placed by.
            lights = new PPath();
            if (!AllNodes.Contains(lights))
                AddChild(lights);

            // Sets runwayLength, runwayWidth and the offset fields used by the light helpers
            // below. For Hidden it skips DrawRunway, so the lights use the values left from the
            // last draw, or zero on the first one.
            DoDrawing(drawType);

            DrawApproachLights();
            DrawRunwayLights();
            DrawVasi();

            // Offsets are applied before rotation, and the heading is stored so that the next Draw
            // can reverse exactly this rotation.
            SetOffset();

            RotateBy((float)runway.Heading);
            currentHeading = (float)runway.Heading;

            InvalidatePaint();
        }

        /// <summary>
        /// After a drag ends, the ILS shapes of an orphan runway are moved to the runway's new
        /// position and heading.
        /// </summary>
        public override void EndDrag()
        {
            base.EndDrag();
            DrawOrphanIls();
        }

        /// <summary>
        /// Only does work for an orphan runway. Every Vor item among its children is snapped to the
        /// runway's position and heading and then redrawn. Items of any other type are skipped.
        /// </summary>
        private void DrawOrphanIls()
        {
            if (runway.IsOrphanRunway)
            {
                int count = runway.Items.Count;
                for (int i = 0; i < count; i++)
                {
                    SceneryBase item = runway.Items[i];

                    if (item.Type != SceneryObjectType.Vor)
                        continue;

                    Vor vor = (Vor)item;
                    vor.Position = runway.Position;
                    vor.Heading = runway.Heading;

                    // Each VOR item's Tag must hold its SYRITIAIls shape, or this cast fails.
                    SYRITIAIls ils = (SYRITIAIls)item.Tag;
                    ils.Draw(DrawType.Normal);
                }
            }
        }

        /// <summary>
        /// Builds a multi-line description joined with CRLF. The heading uses the format 000.0000,
        /// so 45.5 shows as 045.5000. Width and length are shown as stored, followed by the current
        /// dimension unit.
        /// </summary>
        public override string Name()
        {
            string name = "Runway: " + runway.RunwayName;
            name += string.Format("\r\nHeading: {0}", runway.Heading.ToString("000.0000"));
            name += string.Format("\r\nWidth: {0} {1}\r\nLength: {2} {3}\r\nSurface: {4}",
            	runway.Width, DefinedUnits.Dimension,
            	runway.Length, DefinedUnits.Dimension,
            	FSFormat.PascalCase(runway.RunwaySurface.ToString()));

            return name;
        }

        public override string ShortName()
        {
            return "Runway " + runway.RunwayName;
        }

        private void DoDrawing(DrawType drawType)
        {
            // Hidden only hides the lights node. Normal and Selected rebuild the runway and its
            // markings, and Night adds nothing here.
            switch (drawType)
            {
                case DrawType.Hidden:
                    lights.Visible = false;
                    break;

                case DrawType.Normal:
                    SetColors();

                    ChildrenPickable = true;
                    DrawRunway();

                    DrawOrphanIls();
                    break;

                case DrawType.Selected:
                    // A selected runway is filled with the locked colour when it is locked and
                    // with the selected colour otherwise, instead of its surface colour.
                    Brush = sceneryObject.LockStatus == LockStatus.Locked ? new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM)) : new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));
                    Pen = null;

                    ChildrenPickable = true;
                    DrawRunway();

                    DrawOrphanIls();

                    // Draw the drag/select handle
                    SYRITIAHandle handle = new SYRITIAHandle(layer, this);
                    // Places the drag handle past the secondary end. For example, with
                    // runwayLength 1000 and a secondary extension of 0, the handle sits at y =
                    // -(500 + 0 + 15) = -515.
                    handle.OffsetBy(0f, (float)(-((runwayLength / 2f) + runway.SecondaryExtension.Length + 15d)));

                    AddChild(handle);
                    handle.Draw(DrawType.Selected);

                    lights.Visible = true;
                    break;

                case DrawType.Night:
                    break;
            }
        }


        public override void SetColors()
        {
            // Fills with the colour for the runway surface, darkened by the night factor when
            // night mode is on. Markings are hidden at night, while lights stay visible.
            SetBrush(SYRITIAShapeHelper.SurfaceColor(runway.RunwaySurface), G.Night, G.NightDarkenFactor);
            Pen = null;

            lights.Visible = true;
            markings.Visible = !G.Night;
        }

        private void DrawRunway()
        {
            // Reads lengths from the model each time, so the drawing always follows the current
            // runway values.
            primaryOffsetLength = (float)runway.PrimaryOffsetThreshold.Length;
            primaryOverrunLength = (float)runway.PrimaryExtension.Length;
            secondaryOffsetLength = (float)runway.SecondaryOffsetThreshold.Length;
            secondaryOverrunLength = (float)runway.SecondaryExtension.Length;

            runwayWidth = (float)runway.Width;
            // A zero width is changed to 1, so the rectangle and the width-based markings never
            // end up with zero size.
            if (runwayWidth == 0)
                runwayWidth = 1f;

            runwayLength = (float)runway.Length;

            // In meters mode every length is divided by 3.28084, the number of feet in a meter.
            // For example, a width of 150 becomes about 45.72.
            if (DefinedUnits.Dimension == DimensionUnits.Meters)
            {
                runwayWidth /= 3.28084f;
                runwayLength /= 3.28084f;

                primaryOffsetLength /= 3.28084f;
                secondaryOffsetLength /= 3.28084f;
                primaryOverrunLength /= 3.28084f;
                secondaryOverrunLength /= 3.28084f;
            }

            drawLength = runwayLength + secondaryOverrunLength + primaryOverrunLength;
            drawWidth = runwayWidth;

            if (runway.Markings.EdgePavement)
                drawWidth *= 1.06f;

            // The rectangle's top edge is at -(L/2 + secondary overrun), and its height covers
            // both overruns. With L=1000, a secondary overrun of 100 and a primary overrun of 50,
            // it runs from y=-600 to y=550.
            DrawBasicRunway(-(drawWidth / 2), -((runwayLength / 2) + secondaryOverrunLength), drawWidth, drawLength);
            DrawMarkings();
        }

        private void DrawBasicRunway(float x, float y, float width, float length)
        {
            AddRectangle(x, y, width, length);
        }

        /// <summary>
        /// Builds one VASI bar as a short horizontal line whose colour depends on the draw type.
        /// The listed VASI types get a 15-unit length, and any other type gives a zero-length line.
        /// BiasX sets the distance from the centre line and BiasZ sets the position along the
        /// runway. Left and opposite positions are made by negating X and Y.
        /// </summary>
        private void DrawVasi(Vasi vasi, VasiLocation location, DrawType drawType)
        {
            PPath path = new PPath() { Pickable = false };
            float offset = 0;
            VasiType vasiType = vasi.VasiType;

            path.Brush = null;
            switch (drawType)
            {
                case DrawType.Normal:
                    path.Pen = new Pen(Brushes.Red, 2.5f);
                    break;

                case DrawType.Selected:
                    path.Pen = sceneryObject.LockStatus == LockStatus.Locked ? new Pen(new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM)), 2.5f) : new Pen(new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM)), 2.5f);
                    break;

                case DrawType.Hidden:
                    path.Pen = null;
                    break;

                case DrawType.Night:
                    break;
            }

            switch (vasiType)
            {
                case VasiType.Vasi_2_Bar_2PAPI:
                case VasiType.Vasi_2_Bar_4PAPI:
                case VasiType.Vasi_4_Bar_2PAPI:
                case VasiType.Vasi_4_Bar_4PAPI:
                case VasiType.Vasi_Tricolored:
                case VasiType.Vasi_Tricolored_2:
                case VasiType.Vasi_Pulsating:
                case VasiType.Vasi_Pulsating_2:
                case VasiType.Vasi_3_Bar_2PAPI:
                case VasiType.Vasi_3_Bar_4PAPI:
                case VasiType.Vasi_6_Bar_2PAPI:
                case VasiType.Vasi_6_Bar_4PAPI:
                case VasiType.One_Bar_Approach_Slope_Indicator:
                    offset = 15f;
                    break;
            }

            float posX = (float)vasi.BiasX;
            float posY = (float)vasi.BiasZ;

            // The bias values get the same meters conversion as the runway lengths, so the bar
            // stays in step with the runway's scale.
            if (DefinedUnits.Dimension == DimensionUnits.Meters)
            {
                posX /= 3.28084f;
                posY /= 3.28084f;
            }

            switch (location)
            {
                case VasiLocation.Left:
                    path.AddLine(-(posX + offset), posY, -posX, posY);
                    break;

                case VasiLocation.Right:
                    path.AddLine(posX + offset, posY, posX, posY);
                    break;

                case VasiLocation.OppsiteRight:
                    path.AddLine(posX + offset, -posY, posX, -posY);
                    break;

                case VasiLocation.OppsiteLeft:
                    path.AddLine(-(posX + offset), -posY, -posX, -posY);
                    break;
            }

            AddChild(path);
        }

        /// <summary>
        /// Draws a yellow line across the runway at the threshold on the extension's end. Chevrons
        /// are built for both extension types but added only for Stabilized ones.
        /// </summary>
        private void DrawExtension(RunwayExtension extension)
        {
            PPath line = PPath.CreateLine(0, 0, runwayWidth, 0);
            line.Brush = null;
            line.Pen = new Pen(yellowMarkingsBrush, 1f);

            PPath chevrons;
            if (extension.End == RunwayEnd.Primary)
            {
                // The primary line and chevrons start at y = +L/2, and the chevrons grow outward
                // in +Y.
                line.OffsetBy(-(runwayWidth / 2f), runwayLength / 2f);

                chevrons = DrawChevrons(primaryOverrunLength);
                chevrons.OffsetBy(0, runwayLength / 2);
            }
            else
            {
                line.OffsetBy(-(runwayWidth / 2f), -(runwayLength / 2f));

                chevrons = DrawChevrons(secondaryOverrunLength);
                // The secondary chevrons are flipped 180 degrees and moved up by their full
                // height, so they extend in -Y from y = -L/2.
                chevrons.RotateInPlace(180f);
                chevrons.OffsetBy(0, -((runwayLength / 2) + chevrons.FullBounds.Height));
            }

            markings.AddChild(line);

            if (extension.ExtensionType == RunwayExtensionType.Stabilized)
                markings.AddChild(chevrons);
        }

        /// <summary>
        /// Rebuilds every painted marking from the current runway settings. DrawIdents must run
        /// before DrawCenterLine, because the centre line is shortened by the text heights that
        /// DrawIdents sets.
        /// </summary>
        private void DrawMarkings()
        {
            markings.RemoveAllChildren();
            markings.Reset();
            if (!AllNodes.Contains(markings))
                AddChild(markings);

            // These text nodes stay empty when idents are off, but they are still added and their
            // heights are still read.
            PText primaryText = new PText();
            PText secondaryText = new PText();

            if (runway.PrimaryExtension.Active == true)
                DrawExtension(runway.PrimaryExtension);

            if (runway.SecondaryExtension.Active == true)
                DrawExtension(runway.SecondaryExtension);

            if (runway.PrimaryOffsetThreshold.Active == true)
                DrawOffsetThreshold(RunwayEnd.Primary);

            if (runway.SecondaryOffsetThreshold.Active == true)
                DrawOffsetThreshold(RunwayEnd.Secondary);

            if (runway.Markings.Edges == true)
                DrawEdgeLines(0.375f);

            DrawIdents(primaryText, secondaryText);

            if (runway.Markings.Dashes == true)
                DrawCenterLine(primaryText, secondaryText);

            // Draw the closed crosses or threshold stripes
            if (runway.Markings.PrimaryClosed)
            {
                PPath cross1 = DrawClosed();
                cross1.OffsetBy(0, (runwayLength / 2.0f) - primaryOffsetLength - 8.5f);
                markings.AddChild(cross1);
            }
            else if (runway.Markings.Threshold)
            {
                PPath cross1 = DrawThresholdStripes();
                // The primary stripes start 50 units inside the displaced threshold, and their 40
                // or 45 unit height reaches about up to it. The secondary stripes start 5 units
                // inside it.
                cross1.OffsetBy(0, (runwayLength / 2.0f) - primaryOffsetLength - 50);
                markings.AddChild(cross1);
            }

            if (runway.Markings.SecondaryClosed == true)
            {
                PPath cross2 = DrawClosed();
                cross2.OffsetBy(0, -(runwayLength / 2.0f) + secondaryOffsetLength + 8.5f);
                markings.AddChild(cross2);
            }
            else if (runway.Markings.Threshold)
            {
                PPath cross2 = DrawThresholdStripes();
                cross2.OffsetBy(0, -(runwayLength / 2.0f) + secondaryOffsetLength + 5.0f);
                markings.AddChild(cross2);
            }

            if (runway.Markings.Touchdown)
            {
                // Touchdown bars sit 345 units inside the primary threshold and 300 units inside
                // the secondary one, both measured after the offset length.
                PPath touchdownZone = DrawTouchdown();
                touchdownZone.OffsetBy(0, (runwayLength / 2.0f) - primaryOffsetLength - 345);
                markings.AddChild(touchdownZone);

                PPath touchdownZone2 = DrawTouchdown();
                touchdownZone2.OffsetBy(0, -((runwayLength / 2.0f) - secondaryOffsetLength - 300));
                markings.AddChild(touchdownZone2);
            }

            // Keeps the lights node above the newly added markings, so the lights are painted over
            // them.
            lights.MoveToFront();
        }

        /// <summary>
        /// Forms an X from a 3-by-18 and an 18-by-3 yellow rectangle rotated 45 degrees about their
        /// parent's origin.
        /// </summary>
        private PPath DrawClosed()
        {
            PPath group = new PPath();
            PPath rect1 = new SYRITIARectangle(3, 18, yellowMarkingsBrush, null);
            PPath rect2 = new SYRITIARectangle(18, 3, yellowMarkingsBrush, null);
            group.AddChild(rect1);
            group.AddChild(rect2);

            group.RotateBy(45f);

            return group;
        }

        /// <summary>
        /// Draws a displaced threshold: a line across the runway, four arrowheads along it, and a
        /// row of directors back toward the runway end, spaced 59.5 units apart.
        /// </summary>
        private void DrawOffsetThreshold(RunwayEnd end)
        {
            PPath line = PPath.CreateLine(0, 0, runwayWidth, 0);
            line.Brush = markingsBrush;
            line.Pen = new Pen(markingsBrush, 1.5f);

            if (end == RunwayEnd.Primary)
            {
                float posY = runwayLength / 2f - primaryOffsetLength;
                line.OffsetBy(-(runwayWidth / 2f), posY);

                // The arrow positions are -0.4W, -0.15W, 0.1W and 0.35W. With W=40 that gives -16,
                // -6, 4 and 14.
                float posX = -(0.4f * runwayWidth);
                for (int i = 0; i < 4; i++)
                {
                    PPath arrow = DrawArrow();
                    if (i > 0)
                        posX += (runwayWidth / 4f);

                    arrow.OffsetBy(posX, posY);
                    markings.AddChild(arrow);
                }

                // Primary directors start 30 units beyond the threshold line and stop once another
                // step would pass offset - 59.5. With an offset of 200 they sit at +30 and +89.5.
                posX = 30;
                while (posX < (primaryOffsetLength - 59.5f))
                {
                    PPath director = DrawOffsetDirector();
                    director.OffsetBy(0, posY + posX);
                    markings.AddChild(director);
                    posX += 59.5f;
                }
            }
            else
            {
                float posY = -(runwayLength / 2f - secondaryOffsetLength);
                line.OffsetBy(-(runwayWidth / 2), posY);

                float posX = -(0.4f * runwayWidth);
                for (int i = 0; i < 4; i++)
                {
                    PPath arrow = DrawArrow();
                    arrow.RotateInPlace(180f);

                    if (i > 0)
                        posX += (runwayWidth / 4f);

                    // Each flipped arrow is shifted by its own height, so after the 180-degree
                    // turn its tip lands on the threshold line.
                    arrow.OffsetBy(posX, posY - arrow.Height);
                    markings.AddChild(arrow);
                }

                // Secondary directors start at 59.5 and continue while less than the offset. With
                // an offset of 200 they sit at 59.5, 119 and 178.5 units beyond the line.
                posX = 59.5f;
                while (posX < secondaryOffsetLength)
                {
                    PPath director = DrawOffsetDirector();
                    director.OffsetBy(0, posY - posX);
                    director.RotateInPlace(180f);

                    markings.AddChild(director);
                    posX += 59.5f;
                }
            }

            markings.AddChild(line);
        }

        /// <summary>
        /// Builds two 45-unit bars with a 10-wide pen. Their centres are 10 units in from each
        /// runway edge.
        /// </summary>
        private PPath DrawTouchdown()
        {
            PPath touchdown = new PPath();
            Pen pen = new Pen(markingsBrush, 10.0f);

            float offset = (runwayWidth / 2.0f) - 10.0f;
            PPath left = PPath.CreateLine(-offset, 0, -offset, 45);
            left.Pen = pen;
            left.Brush = null;
            touchdown.AddChild(left);

            PPath right = PPath.CreateLine(offset, 0, offset, 45);
            right.Pen = pen;
            right.Brush = null;
            touchdown.AddChild(right);

            return touchdown;
        }

        private PPath DrawThresholdStripes()
        {
            float width;
            float spaceWidth;
            float height;
            // FSX uses three-and-a-half-wide stripes with a gap of one and a height of 40. Other
            // targets use 1.75 for both, with a height of 45.
            if (FSEnvironment.TargetVersion == FSVersion.FSX)
            {
                width = 3.5f;
                spaceWidth = 1f;
                height = 40f;
            }
            else
            {
                width = 1.75f;
                spaceWidth = 1.75f;
                height = 45f;
            }

            float spaceWith = spaceWidth + width;

            Pen pen = new Pen(markingsBrush, width);

            // The count is always even and capped at 16. With FSX and W=45 the pitch is 4.5, so
            // (22.5 - 4.5) / 4.5 = 4 and the count is 8. Any width of 9 or less gives 0 stripes.
            int count = (int)((runwayWidth / 2.0f - spaceWith) / (spaceWith)) * 2;
            if (count > 16) count = 16;

            PPath stripes = new PPath();
            stripes.Pen = pen;

            float x = 0;
            for (int i = 0; i < count; i++)
            {
                PPath stripe = PPath.CreateLine(x, 0, x, height);
                stripe.Pen = pen;
                stripes.AddChild(stripe);
                x += spaceWith;

                // After the first half, one extra pitch is skipped, which leaves a gap over the
                // centre line. With 8 stripes at a pitch of 4.5, the final offset of -18 centres
                // them at ±4.5, ±9, ±13.5 and ±18.
                if (i == (count / 2) - 1)
                    x += spaceWith;
            }

            stripes.OffsetBy((-(count / 2) * spaceWith), 0);
            return stripes;
        }

        /// <summary>
        /// Fits the dashed centre line between the thresholds, shortened by both ident heights and
        /// by 100 when threshold stripes exist. With L=2000, no offsets, stripes on and idents off,
        /// it runs from -950 to 950.
        /// </summary>
        private void DrawCenterLine(PText primaryText, PText secondaryText)
        {
            float length = runwayLength - primaryOffsetLength - secondaryOffsetLength;
            float posY = runwayLength / 2.0f - secondaryOffsetLength;

            if (runway.Markings.Ident)
            {
                length -= primaryText.Height + secondaryText.Height;
                posY -= secondaryText.Height;
            }

            if (runway.Markings.Threshold)
            {
                length -= 100;
                posY -= 50;
            }

            PPath centerLine = PPath.CreateLine(0, 0, 0, length);
            // System.Drawing scales DashPattern entries by pen width, so with a 0.75 pen these
            // give dashes of 26.25 and gaps of 18.75.
            float[] dashPattern = new float[] { 35f, 25f };

            centerLine.Brush = markingsBrush;
            centerLine.Pen = new Pen(markingsBrush, 0.75f);
            centerLine.Pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom;
            centerLine.Pen.DashPattern = dashPattern;

            centerLine.OffsetBy(0, -posY);

            markings.AddChild(centerLine);
        }

        private void DrawIdents(PText primaryText, PText secondaryText)
        {
            string primaryIdent = string.Empty;
            string secondaryIdent = string.Empty;

            int primaryNumber = (int)runway.PrimaryRunwayNumber;
            // Numbers above 36 are compass designators. Each one is paired with the opposite
            // direction for the secondary end, for example NE with SW.
            if (primaryNumber > 36)
            {
                switch (runway.PrimaryRunwayNumber)
                {
                    case RunwayNumber.North:
                        primaryIdent = "N";
                        secondaryIdent = "S";
                        break;

                    case RunwayNumber.NorthEast:
                        primaryIdent = "NE";
                        secondaryIdent = "SW";
                        break;

                    case RunwayNumber.East:
                        primaryIdent = "E";
                        secondaryIdent = "W";
                        break;

                    case RunwayNumber.SouthEast:
                        primaryIdent = "SE";
                        secondaryIdent = "NW";
                        break;

                    case RunwayNumber.South:
                        primaryIdent = "S";
                        secondaryIdent = "N";
                        break;

                    case RunwayNumber.SouthWest:
                        primaryIdent = "SW";
                        secondaryIdent = "NE";
                        break;

                    case RunwayNumber.West:
                        primaryIdent = "W";
                        secondaryIdent = "E";
                        break;

                    case RunwayNumber.NorthWest:
                        primaryIdent = "NW";
                        secondaryIdent = "SE";
                        break;
                }
            }

            else
            {
                primaryIdent = primaryNumber.ToString();

                if (runway.Markings.LeadingZeroIdent)
                    primaryIdent = primaryNumber.ToString("00");

                int secondaryNumber = (int)runway.SecondaryRunwayNumber;
                secondaryIdent = secondaryNumber.ToString();

                if (runway.Markings.LeadingZeroIdent)
                    secondaryIdent = secondaryNumber.ToString("00");
            }

            // A designator adds the first letter of its enum name on a second line below the
            // number.
            if (runway.PrimaryRunwayDesignator != RunwayDesignator.None)
                primaryIdent += ("\r\n" + runway.PrimaryRunwayDesignator.ToString().Substring(0, 1));

            if (runway.Markings.Ident == true)
            {
                primaryText.Text = primaryIdent;

                primaryText.TextBrush = markingsBrush;
                primaryText.Font = new Font(G.Fonts.Families[0], 15, FontStyle.Bold);
                primaryText.TextAlignment = StringAlignment.Center;
            }

            primaryText.TextAlignment = StringAlignment.Center;

            // The primary ident is placed above the threshold, moved further in by 12.5 past a
            // closed cross or by 50 past the threshold stripes.
            float posY = runwayLength / 2.0f - (primaryOffsetLength + primaryText.Height);
            if (runway.Markings.PrimaryClosed)
                posY -= 12.5f;
            else if (runway.Markings.Threshold)
                posY -= 50f;

            // Dividing by 2.6 instead of 2 places the text slightly right of centre.
            primaryText.OffsetBy(-(primaryText.Width / 2.6f), posY);

            markings.AddChild(primaryText);

            if (runway.SecondaryRunwayDesignator != RunwayDesignator.None)
                secondaryIdent += ("\r\n" + runway.SecondaryRunwayDesignator.ToString().Substring(0, 1));

            if (runway.Markings.Ident == true)
            {
                secondaryText.Text = secondaryIdent;

                secondaryText.TextBrush = markingsBrush;
                secondaryText.Font = new Font(G.Fonts.Families[0], 15, FontStyle.Bold);
                secondaryText.TextAlignment = StringAlignment.Center;
            }

            secondaryText.TextAlignment = StringAlignment.Center;

            // The secondary text is turned 180 degrees, so it reads correctly from the opposite
            // end. Its offsets are mirrored in sign.
            secondaryText.RotateBy(180);
            posY = -runwayLength / 2.0f + (secondaryOffsetLength + secondaryText.Height);

            if (runway.Markings.SecondaryClosed)
                posY += 12.5f;
            else if (runway.Markings.Threshold)
                posY += 50f;

            secondaryText.OffsetBy(secondaryText.Width / 2.6f, posY);

            markings.AddChild(secondaryText);
        }

        /// <summary>
        /// Draws two thin lines the full runway length, each set in from its edge by the given
        /// amount.
        /// </summary>
        private void DrawEdgeLines(float insideEdgeBy)
        {
            PPath leftEdge = PPath.CreateLine(0, 0, 0, runwayLength);
            leftEdge.Pen = new Pen(markingsBrush, 0.75f);
            leftEdge.Brush = null;
            leftEdge.OffsetBy(-((runwayWidth / 2.0f) - insideEdgeBy), -(runwayLength / 2.0f));

            markings.AddChild(leftEdge);

            PPath rightEdge = PPath.CreateLine(0, 0, 0, runwayLength);
            rightEdge.OffsetBy((runwayWidth / 2.0f) - insideEdgeBy, -(runwayLength / 2.0f));
            rightEdge.Pen = new Pen(markingsBrush, 0.75f);
            rightEdge.Brush = null;

            markings.AddChild(rightEdge);
        }

        private void DrawApproachLights()
        {
            // The primary end adds REIL, touchdown, end and approach lights when each is enabled,
            // and every light shape receives true as the end flag.
            if (runway.PrimaryApproachLights.Active == true)
            {
                if (runway.PrimaryApproachLights.REIL == true)
                    lights.AddChild(new SYRITIARunwayReilLights(runwayLength, runwayWidth, primaryOffsetLength, secondaryOffsetLength, true));

                if (runway.PrimaryApproachLights.Touchdown == true)
                    lights.AddChild(new SYRITIARunwayTouchdownLights(runwayLength, runwayWidth, primaryOffsetLength, secondaryOffsetLength, true));

                if (runway.PrimaryApproachLights.EndLights == true)
                    lights.AddChild(new SYRITIARunwayEndLights(runwayLength, runwayWidth, primaryOffsetLength, secondaryOffsetLength, true));

                if (runway.PrimaryApproachLights.LightType != ApproachLightType.NoApproachAssistance)
                    lights.AddChild(new SYRITIARunwayApproachLights(runway.PrimaryApproachLights.LightType, runwayLength, runwayWidth, primaryOffsetLength, secondaryOffsetLength, runway.PrimaryApproachLights.StrobeCount, true));
            }

            // The secondary end is null-checked here, adds its lights in a slightly different
            // order, and passes false as the end flag.
            if (runway.SecondaryApproachLights != null && runway.SecondaryApproachLights.Active == true)
            {
                if (runway.SecondaryApproachLights.REIL == true)
                    lights.AddChild(new SYRITIARunwayReilLights(runwayLength, runwayWidth, primaryOffsetLength, secondaryOffsetLength, false));

                if (runway.SecondaryApproachLights.EndLights == true)
                    lights.AddChild(new SYRITIARunwayEndLights(runwayLength, runwayWidth, primaryOffsetLength, secondaryOffsetLength, false));

                if (runway.SecondaryApproachLights.Touchdown == true)
                    lights.AddChild(new SYRITIARunwayTouchdownLights(runwayLength, runwayWidth, primaryOffsetLength, secondaryOffsetLength, false));

                if (runway.SecondaryApproachLights.LightType != ApproachLightType.NoApproachAssistance)
                    lights.AddChild(new SYRITIARunwayApproachLights(runway.SecondaryApproachLights.LightType, runwayLength, runwayWidth, primaryOffsetLength, secondaryOffsetLength, runway.SecondaryApproachLights.StrobeCount, false));
            }
        }

        private void DrawRunwayLights()
        {
            if (runway.Lighting.EdgeLights != RunwayLightType.None)
                lights.AddChild(new SYRITIARunwayEdgeLights(runwayWidth, runwayLength, primaryOffsetLength, secondaryOffsetLength, runway.Lighting.EdgeLights, runway.Markings.Precision));

            // The centre-light shape receives the runway length and half of it, along with the
            // light type and the red-centre setting.
            if (runway.Lighting.CenterLights != RunwayLightType.None)
                lights.AddChild(new SYRITIARunwayCenterLights(runwayLength, runwayLength / 2.0f, runway.Lighting.CenterLights, runway.Lighting.CenterRed));
        }

        /// <summary>
        /// Each active VASI record on the four sides is added as a light shape, with the secondary
        /// sides mapped to the opposite locations.
        /// </summary>
        private void DrawVasi()
        {
            if (runway.PrimaryLeftVasi.Active)
                lights.AddChild(new SYRITIARunwayVasiLights(runway.PrimaryLeftVasi, VasiLocation.Left));

            if (runway.PrimaryRightVasi.Active)
                lights.AddChild(new SYRITIARunwayVasiLights(runway.PrimaryRightVasi, VasiLocation.Right));

            if (runway.SecondaryLeftVasi.Active)
                lights.AddChild(new SYRITIARunwayVasiLights(runway.SecondaryLeftVasi, VasiLocation.OppsiteLeft));

            if (runway.SecondaryRightVasi.Active)
                lights.AddChild(new SYRITIARunwayVasiLights(runway.SecondaryRightVasi, VasiLocation.OppsiteRight));
        }

        /// <summary>
        /// Builds a V at the threshold, then a chevron every 30 units starting at 30 + W/4 while
        /// inside the overrun length. A shorter final chevron fills any leftover space longer than
        /// 2.5.
        /// </summary>
        private PPath DrawChevrons(float length)
        {
            PPath chevrons = new PPath();

            Pen pen = new Pen(yellowMarkingsBrush, 1.0f);
            PPath line1 = PPath.CreateLine(-runwayWidth / 2, runwayWidth / 4, -runwayWidth / 4, 0);
            line1.Pen = pen;
            line1.Brush = null;
            chevrons.AddChild(line1);

            PPath line2 = PPath.CreateLine(runwayWidth / 4, 0, runwayWidth / 2, runwayWidth / 4);
            line2.Pen = pen;
            line2.Brush = null;
            chevrons.AddChild(line2);

            float posX = 30f + (runwayWidth / 4f);
            while (posX < length)
            {
                PPath line3 = PPath.CreateLine(-runwayWidth / 2, posX, 0, posX - (runwayWidth / 2));
                line3.Pen = pen;
                line3.Brush = null;
                chevrons.AddChild(line3);

                PPath line4 = PPath.CreateLine(runwayWidth / 2, posX, 0, posX - (runwayWidth / 2));
                line4.Pen = pen;
                line4.Brush = null;
                chevrons.AddChild(line4);

                posX += 30;
            }

            // With W=40 and a length of 100, chevrons are drawn at 40 and 70 and the loop ends at
            // 100. The leftover is then 100 - 80 = 20, so a final 20-wide chevron is added.
            float remainingLength = length - (posX - (runwayWidth / 2));
            if (remainingLength > 2.5f)
            {
                PPath line5 = PPath.CreateLine(-remainingLength, length, 0, length - remainingLength);
                line5.Pen = pen;
                line5.Brush = null;
                chevrons.AddChild(line5);

                PPath line6 = PPath.CreateLine(remainingLength, length, 0, length - remainingLength);
                line6.Pen = pen;
                line6.Brush = null;
                chevrons.AddChild(line6);
            }

            return chevrons;
        }

        /// <summary>
        /// Returns an arrowhead made of two 15-unit strokes joined at the tip, with the second
        /// stroke as a child of the first so that both move together.
        /// </summary>
        private PPath DrawArrow()
        {
            PPath line1 = PPath.CreateLine(0, 0, -2.25f, 15f);
            PPath line2 = PPath.CreateLine(0, 0, 2.25f, 15f);

            line1.Brush = null;
            line1.Pen = new Pen(markingsBrush, .75f);

            line2.Brush = null;
            line2.Pen = new Pen(markingsBrush, .75f);

            line1.AddChild(line2);

            return line1;
        }

        /// <summary>
        /// A stem from 13.5 to 35 with an arrowhead at the origin above it, used as a director in
        /// displaced thresholds.
        /// </summary>
        private PPath DrawOffsetDirector()
        {
            PPath line = PPath.CreateLine(0, 13.5f, 0, 35);

            line.Brush = null;
            line.Pen = new Pen(markingsBrush, .75f);

            line.AddChild(DrawArrow());

            return line;
        }

        /// <summary>
        /// Runs only from the constructor. It fills in missing Markings and approach-light records,
        /// each tied to this runway, and leaves existing ones unchanged.
        /// </summary>
        private void CheckRunwayChildren()
        {
            if (runway.Markings == null)
                runway.Markings = new RunwayMarkings(runway);

            if (runway.PrimaryApproachLights == null)
                runway.PrimaryApproachLights = new ApproachLight(RunwayEnd.Primary, runway);

            if (runway.SecondaryApproachLights == null)
                runway.SecondaryApproachLights = new ApproachLight(RunwayEnd.Secondary, runway);
        }
    }
}
