using System;
using System.Collections.Generic;
using System.Drawing;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Nodes;
using UMD.HCIL.Piccolo.Util;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// The map node of one scenery object. Offset is the object's position on the map (from
    /// CoordinateTransforms); Draw removes it with ReverseOffset, rebuilds the figures at the
    /// origin and puts it back with SetOffset. A drag moves the node itself; EndDrag writes the
    /// distance moved back into the object's coordinates. Undo snapshots are shapes of the same
    /// class, kept on undoStack and redoStack by the subclasses' Do, Undo and Redo.
    /// </summary>
    public class SYRITIAShapeBase : PPath
    {
        protected SceneryBase sceneryObject;
        protected ShapeType shapeType;
        protected List<SYRITIAShapeBase> items = new List<SYRITIAShapeBase>();
        protected Stack<SYRITIAShapeBase> undoStack = new Stack<SYRITIAShapeBase>();
        protected Stack<SYRITIAShapeBase> redoStack = new Stack<SYRITIAShapeBase>();
        protected PLayer layer;
        protected SYRITIAShapeBase parent;
        protected PointF offset;
        protected PointF startDragPosition;
        protected bool drawn, selected, isDraggable, hasDrawProperties;
        private bool usesOffset;
        protected DrawType lastState = DrawType.Normal;
        /// <summary>The draw type last used, and the one to return to after a highlight.</summary>
        protected DrawType lastUsedDrawType, drawTypeBeforeLinkCheck;
        protected float currentHeading;
        /// <summary>The coordinates the node was last placed at.</summary>
        protected double currentLatitude, currentLongitude;
        protected int index;
        protected string name = string.Empty;
        /// <summary>The object's display name, shown by Name() where a shape does not say more.</summary>
        protected string displayName = string.Empty;

        public SceneryBase SceneryObject
        {
            get { return sceneryObject; }
            set { sceneryObject = value; }
        }

        public ShapeType ShapeType
        {
            get { return shapeType; }
            set { shapeType = value; }
        }

        /// <summary>The shapes joined to this one (a taxi point's links, a path's end nodes, ...).</summary>
        public List<SYRITIAShapeBase> Items => items;

        public PLayer Layer
        {
            get { return layer; }
            set { layer = value; }
        }

        public int DrawingLayerID { get; set; }

        /// <summary>Puts the shape in the given layer.</summary>
        public void SetLayer(PLayer pLayer)
        {
            layer = pLayer;
            layer?.AddChild(this);
        }

        /// <summary>The object's index in its list (a vertex's, a parking spot's, ...).</summary>
        public int Index
        {
            get { return index; }
            set { index = value; }
        }

        /// <summary>The shape that owns this one (a vertex's polygon, a handle's shape); not the scene-graph parent.</summary>
        public new SYRITIAShapeBase Parent
        {
            get { return parent; }
            set { parent = value; }
        }

        /// <summary>The object's place on the map, kept apart from the node's transform.</summary>
        public new PointF Offset
        {
            get { return offset; }
            set { offset = value; }
        }

        public bool IsDraggable
        {
            get { return isDraggable; }
            set { isDraggable = value; }
        }

        public bool IsSelected => selected;

        public bool HasDrawProperties => hasDrawProperties;

        public DrawType LastState => lastState;

        /// <summary>
        /// Clears the figures and child nodes; subclasses then draw themselves anew. Offset is
        /// taken from the object's coordinates, and a shape placed by SetOffset is moved there.
        /// </summary>
        public virtual void Draw(DrawType drawType)
        {
            Reset();
            RemoveAllChildren();
            if (sceneryObject == null || (drawn && !usesOffset)) return;
            offset = CoordinateTransforms.CoordinatesToOffsetXY(sceneryObject, FSEnvironment.CoordMathMethod);
            if (drawn) base.SetOffset(offset.X, offset.Y);
        }

        /// <summary>Draws the shape selected or not; returns true when that failed.</summary>
        public virtual bool Selected(bool isSelected)
        {
            selected = isSelected;
            lastState = selected ? DrawType.Selected : DrawType.Normal;
            Draw(lastState);
            return false;
        }

        public virtual string Name()
        {
            return displayName;
        }

        public virtual string ShortName()
        {
            return shapeType.ToString();
        }

        public virtual void SetColors() { }

        public virtual bool HideWhenSmall()
        {
            return false;
        }

        /// <summary>Removes what the shape added to the map beside itself.</summary>
        public virtual void CleanUp()
        {
            G.Layers.RemoveShapeFromLayer(this);
        }

        #region Undo and redo

        /// <summary>Records the state before a change: the object's own history, then the shape's.</summary>
        public virtual void Do(bool cascade)
        {
            sceneryObject?.Do(cascade);
            SaveState();
        }

        public virtual void Undo(bool cascade)
        {
            sceneryObject?.Undo(cascade);
        }

        public virtual void Redo(bool cascade)
        {
            sceneryObject?.Redo(cascade);
        }

        public virtual void SaveState() { }

        public virtual void RestoreState() { }

        #endregion

        #region Position and dragging

        public void SetOffset()
        {
            usesOffset = true;
            TranslateBy(offset.X, offset.Y);
        }

        public void ReverseOffset()
        {
            TranslateBy(-offset.X, -offset.Y);
        }

        public virtual void StartDrag(PInputEventArgs e)
        {
            StartDrag();
        }

        /// <summary>Remembers where the node's centre stood when the drag began.</summary>
        public virtual void StartDrag()
        {
            startDragPosition = CenterPoint();
        }

        /// <summary>The centre of the shape's own figures, in its layer's coordinates.</summary>
        public PointF CenterPoint()
        {
            return LocalToParent(PUtil.CenterOfRectangle(Bounds));
        }

        /// <summary>Moves the node by the drag's size, then ends the drag.</summary>
        public virtual void EndDrag(SizeF s)
        {
            OffsetBy(s.Width, s.Height);
            EndDrag();
        }

        /// <summary>
        /// The node has been moved on the map: the distance between its transform and Offset goes
        /// into the object's coordinates (screen Y grows southward), and the shape is redrawn there.
        /// </summary>
        public virtual void EndDrag()
        {
            if (sceneryObject == null) return;
            float dx = OffsetX - offset.X, dy = OffsetY - offset.Y;
            if (dx == 0 && dy == 0) return;
            var position = sceneryObject.Position;
            position.Latitude.Decimal = FSCoordMath.IncrementLatitudeByOffsetY(position, -dy, FSEnvironment.CoordMathMethod);
            position.Longitude.Decimal = FSCoordMath.IncrementLongitudeByOffsetX(position, dx, position.Latitude.Decimal, FSEnvironment.CoordMathMethod);
            Draw(lastState);
        }

        /// <summary>Puts the object at the given coordinates and redraws it there.</summary>
        public virtual void Move(FSPoint endReference)
        {
            if (sceneryObject == null) return;
            sceneryObject.Position.Latitude.Decimal = endReference.Latitude.Decimal;
            sceneryObject.Position.Longitude.Decimal = endReference.Longitude.Decimal;
            Draw(lastState);
        }

        #endregion
    }
}
