/*
 * Draws the user's aircraft as a red marker on the airport view and keeps it at a given latitude,
 * longitude and heading. UpdatePosition stores the three values and redraws. Draw undoes the
 * translation and rotation from the previous draw, then DoDrawing rebuilds the marker geometry
 * around the local origin. Draw then moves the node to the view offset of the new position and
 * rotates it by the heading. The applied offset and heading are remembered between calls so that
 * each redraw can reverse them first.
 */
using System;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Forms;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;
using System.Drawing.Drawing2D;



namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// Models an Aircraft on the airport
    /// </summary>
    [Serializable]
    public class SYRITIAAircraft : SYRITIAShapeBase
    {

        #region Private Fields

        /// <summary>
        /// Latest heading, latitude and longitude given to UpdatePosition; Draw reads them to place
        /// and turn the marker.
        /// </summary>
        private double heading;
        private double latitude;
        private double longitude;
        private float wingspan;
        /// <summary>
        /// Half the marker's diameter, set in DoDrawing; it is the length of each line that sticks
        /// out past the circle.
        /// </summary>
        private float delta;
        private float penWidth = 1f;
        private float userPostitionRadius = 0.025f;

        #endregion

        #region Constructors

        /// <summary>
        /// Default class constructor
        /// </summary>
        public SYRITIAAircraft()
        {
            Initialize();
        }

        #endregion

        #region Internal Methods

        /// <summary>
        /// Room for expansion.  
        /// </summary>
       private void Initialize()
        {
            // Starts undrawn so the first Draw has no earlier transform to undo.
            drawn = false;
            IsDraggable = false;
            shapeType = ShapeType.Aircraft;
            Scale = 1.0f;
            displayName = "User Aircraft";
            Pen = new Pen(Brushes.Red, 0.05f);
            // In Approach design mode this wingspan is made 50 times larger, but DoDrawing
            // recomputes it from the environment wingspan divided by G.AircraftSize on every
            // normal draw.
            wingspan = SYRITIAEnvironment.Wingspan;
            if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Approach)
                wingspan *= 50;
            // Gives the shape a scenery object so Draw has somewhere to store the position.
            SceneryObject = new SceneryBase();
            G.Layers.AssignLayer(this);
        }

        /// <summary>
        /// Sets the new placement and redraws at once; the values take effect only through Draw.
        /// </summary>
        public void UpdatePosition(double pLatitude, double pLongitude, double pHeading)
        {
            heading = pHeading;
            latitude = pLatitude;
            longitude = pLongitude;
            Draw(DrawType.Normal);
        }

        /// <summary>
        /// Changes the scale of the aircraft as the view zooms
        /// </summary>
        /// <param name="viewScale"></param>
        public void ChangeScale(float viewScale)
        {
            // Pen width is inversely proportional to the view scale and clamped to 0.01..1. A view
            // scale of 0.5 gives 1.5, which is cut to 1; a scale of 10 gives 0.075; a scale of 100
            // gives 0.0075, which is raised to 0.01.
            var size = 0.75f / viewScale;
            if (size > 1)
                size = 1;
            if (size < 0.01)
                size = 0.01f;
            Pen.Width = size;
            Pen.Color = Color.Red;
            Draw(DrawType.Normal);
        }

        /// <summary>
        /// Draws this aircraft based on a specified drawing context option.
        /// </summary>
        /// <param name="drawType">The drawing option for this aircraft.</param>
        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            // After the first draw the node still carries the last rotation and translation.
            // Undoing the rotation and then the translation, the reverse of the order they were
            // applied, brings the node back to the origin before the new ones are added.
            if (drawn)
            {
                RotateBy(-currentHeading, 0, 0);
                TranslateBy(-Offset.X, -Offset.Y);
            }
            drawn = true;

            DoDrawing(drawType);
            var latlon = new FSPoint(latitude, longitude);
            SceneryObject.Position = latlon;
            // Converts the position to view offsets with the environment's coordinate method and
            // keeps them so the next Draw can subtract them.
            Offset = CoordinateTransforms.CoordinatesToOffsetXY(latlon, FSEnvironment.CoordMathMethod);
            TranslateBy(Offset.X, Offset.Y);
            RotateBy((float)heading, 0, 0);
            // These recorded values are what the next Draw rotates and moves back by.
            currentLatitude = latitude;
            currentLongitude = longitude;
            currentHeading = (float)heading;

            Repaint();
        }

        /// <summary>
        /// Carries out this aircraft's drawing operations that are performed for all drawing options.
        /// </summary>
        /// <param name="drawType">The type of drawing operation being performed.</param>
        private void DoDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    // Thicker pen for the outer lines and arrow, width 1/G.AircraftSize, ten times
                    // the 0.1/G.AircraftSize pen used for the circle and cross.
                    var p = new Pen(Brushes.Red, 1.0f/G.AircraftSize);
                    wingspan = SYRITIAEnvironment.Wingspan / G.AircraftSize;
                    Pen = new Pen(Brushes.Red, 0.1f / G.AircraftSize);
                    // With wingspan 10, delta is 5 and arrowsize is 2. The circle has radius 5
                    // about the origin and the cross spans -5..5 on both axes. The outer lines run
                    // from 5 to 15 along +y, -y, -x and +x, and the crossbar sits at y 13 from x
                    // -2 to 2.
                    delta = wingspan/2;
                    var arrowsize = wingspan/5;
                    AddEllipse(-wingspan / 2, -wingspan / 2, wingspan, wingspan);
                    Brush = null;
                    PPath heading1 = PPath.CreateLine(0, -wingspan/2, 0, wingspan/2);
                    heading1.Pen = Pen;
                    heading1.Brush = null;
                    AddChild(heading1);

                    PPath heading2 = PPath.CreateLine(-wingspan/2, 0, wingspan/2, 0);
                    heading2.Pen = Pen;
                    heading2.Brush = null;
                    AddChild(heading2);

                    PPath heading1a = PPath.CreateLine(0, wingspan/2, 0, wingspan+delta);
                    heading1a.Pen = p;
                    heading1a.Brush = null;
                    AddChild(heading1a);

                    PPath heading1b = PPath.CreateLine(0, -wingspan / 2, 0, -wingspan / 2 - delta);
                    heading1b.Pen = p;
                    heading1b.Brush = null;
                    AddChild(heading1b);

                    PPath arrow = PPath.CreateLine(-arrowsize, wingspan+delta-arrowsize, arrowsize, wingspan+delta-arrowsize);
                    arrow.Pen = p;
                    arrow.Brush = Brushes.Red;
                    AddChild(arrow);

                    PPath tail = PPath.CreateLine(-wingspan/2, 0, -(wingspan+delta), 0);
                    tail.Pen = p;
                    tail.Brush = null;
                    AddChild(tail);

                    PPath winga = PPath.CreateLine(wingspan/2, 0, wingspan + delta, 0);
                    winga.Pen = p;
                    winga.Brush = null;
                    AddChild(winga);

                    // Piccolo does not pick the child lines, so hits land on the aircraft node
                    // itself.
                    ChildrenPickable = false;
                    break;
                case DrawType.Selected:
                    break;
                case DrawType.Night:
                    break;
            }
        }

        #endregion        
    }
}
