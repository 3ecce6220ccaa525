/*
 * Shows a waypoint record as a draggable triangle with a small centre dot, outlined cyan for
 * on-airport waypoints and magenta for all others. Draw removes the previous offset after the
 * first call, lets doDrawing add geometry by DrawType, then sets the offset and invalidates paint.
 * makePoly sizes the triangle from the design mode, and Approach mode adds a large ident label.
 * Do, Undo and Redo forward to the record with cascade true and then move currentState between the
 * inherited stacks.
 */
using System;
using System.Drawing;
using System.Xml.Serialization;
using WelnoVex.AirportDesignEditor.Enumerations;

using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;
using WelnoVex.AirportDesignEditor.Forms;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.AirportDesignEditor.Shapes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIAWaypoint : SYRITIAShapeBase
    {
        private Waypoint waypoint;
        SYRITIAWaypoint currentState;

        public SYRITIAWaypoint()
        {

        }

        /// <summary>
        /// Links the record and the shape both ways through sceneryObject and Tag, then assigns a
        /// layer once shapeType is set.
        /// </summary>
        public SYRITIAWaypoint(Waypoint waypoint)
        {
            sceneryObject = waypoint;
            this.waypoint = waypoint;
            displayName = waypoint.Name;
            waypoint.Tag = this;
            drawn = false;
            IsDraggable = true;
			shapeType = ShapeType.Waypoint;
            G.Layers.AssignLayer(this);
        }

        /// <summary>
        /// Starting a new action clears redo history.
        /// </summary>
        public override void Do(bool cascade)
        {
            waypoint.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        public override void Undo(bool cascade)
        {
            // When the undo stack is empty nothing happens, and the record is not told either.
            if (undoStack.Count > 0)
            {
                waypoint.Undo(true);
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIAWaypoint)undoStack.Pop();
                RestoreState();
            }

        }

        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                waypoint.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIAWaypoint)redoStack.Pop();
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
            string _result;

            // Builds three lines separated by CRLF: the comment, then "Ident: " with the ident,
            // then "Type: " with the type.
            _result = waypoint.Comment + "\r\nIdent: " + waypoint.WaypointIdent + "\r\nType: " + waypoint.WaypointType;

            return _result;

        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);

            if (drawn)
            {
                //remove the old image
                ReverseOffset();
            }
            drawn = true;

			doDrawing(drawType);

			//set the new offset
			SetOffset();
			InvalidatePaint();
        }

        private void doDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    AddPolygon (makePoly());
                    ChildrenPickable = false;
                    // Normal mode has no fill, so only the outline and the centre dot show.
                    Brush = null;
					Pen = waypoint.OnAirport ? Pens.Cyan : Pens.Magenta;
					AddChild(centerPoint());

                    //if in approach mode....
                    if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Approach)
                    {
                        //draw an ident near by
                        PText t = new PText() { Text = waypoint.WaypointIdent, Brush = null, Font = new System.Drawing.Font("Arial", 150), TextBrush = waypoint.OnAirport ? System.Drawing.Brushes.Cyan : System.Drawing.Brushes.Magenta };
                        // Places the label 100 units right of and 100 up from the centre.
                        t.SetOffset(100, -100);
                        AddChild(t);
                    }
                    break;
                case DrawType.Selected:
                    AddPolygon(makePoly());
                    ChildrenPickable = false;
                    // Unlike the tower and navaid shapes, this fill does not depend on lock
                    // status.
                    Brush = new System.Drawing.SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));
                    Pen = waypoint.OnAirport ? Pens.Cyan : Pens.Magenta;
                    AddChild(centerPoint());
	                //if in approach mode....
	                if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Approach)
	                {
		                //draw an ident near by
		                PText t = new PText() { Text = waypoint.WaypointIdent, Brush = null, Font = new System.Drawing.Font("Arial", 150), TextBrush = Brush };
		                t.SetOffset(150, -100);
		                AddChild(t);
	                }
	                break;
                // Hidden and Night add nothing.
                case DrawType.Night:
					break;
            }

        }

        /// <summary>
        /// Static because it reads only the design mode. The apex is at (0,-size) and the base
        /// corners at (size,size) and (-size,size); size is 20 in Airport mode and 250 in any other
        /// mode, so the triangle is 40 or 500 units wide.
        /// </summary>
        private static PointF[] makePoly()
        {
	        float _size;

            if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Airport) _size = 20f; else _size = 250f;
            //define the waypoint as a triangle
            PointF[] _points = new PointF[3];
            _points[0] = new PointF(0, -_size);
            _points[1] = new PointF(_size, _size);
            _points[2] = new PointF(-_size, _size);
            return _points;
        }

        private PNode centerPoint()
        {
			// A black dot 1 unit across, centred on the shape's origin and drawn without an
			// outline.
			PPath _dot = PPath.CreateEllipse(-.5f, -.5f, 1, 1);
			_dot.Brush = System.Drawing.Brushes.Black;
			_dot.Pen = null;
			return _dot;
        }

    }
}
