using System;
using System.Drawing;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;
using UMD.HCIL.Piccolo.Util;
using UMD.HCIL.Piccolo.Handles;
using WelnoVex.Flightsim;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor.EventHandlers
{
	/// <summary>
	/// Defines a handler that draws a new rectangle or ellipse on the layer when the mouse is dragged.
	/// </summary>
	public class SYRITIANewShapeHandler : PDragSequenceEventHandler {
		#region events

		public event NewExcludeEventHandler		NewExclude;
	
		#endregion
		
		#region Fields
	
		// protected fields
		protected PPath					drawShape;
		private bool					rect;
		protected PLayer				layer;
		protected FSPoint				refPoint = new FSPoint();
		protected PointF				refOffset;
		protected PointF				startPoint;
		protected FSPoint				startCoord	= new FSPoint();
		protected FSPoint				endCoord	= new FSPoint();

		#endregion
	
		
		/// <summary>
		/// Create new ShapeHandler.
		/// </summary>
		public SYRITIANewShapeHandler(PLayer layer, FSPoint refPoint, PointF refOffset, bool rect) {
			this.layer = layer;
			this.refPoint = refPoint;
			this.refOffset = refOffset;
			this.rect = rect;
		}

		/// <summary>
		/// Create a new shape.
		/// </summary>
		public override void OnMouseDown(object sender, PInputEventArgs e) {
			base.OnMouseDown(sender, e);
	
			// A shape left from an earlier drag is removed from the layer before a new one is
			// started.
			if (drawShape != null) {
				layer.RemoveChild(drawShape);
				drawShape = null;
			}

			// get the actual points
			this.startPoint.X		= e.Position.X - this.refOffset.X;
			// The start point is kept relative to the reference offset, the same frame the
			// coordinate conversion uses.
			this.startPoint.Y		= e.Position.Y - this.refOffset.Y;
			this.startCoord			= getCoordinates(e);
	
			this.drawShape	= new PPath();
			this.drawShape.Brush	= System.Drawing.Brushes.Transparent;
			this.drawShape.Pen		= new Pen(System.Drawing.Brushes.Black, 0.5F);
	
			layer.AddChild(drawShape);
		}
	
		/// <summary>
		/// When the mouse is dragged modify the currently created new shape.
		/// </summary>
		public override void OnMouseDrag(object sender, PInputEventArgs e) {
			base.OnDrag(sender, e);
			
			this.updateRectangle(e);
		}


		/// <summary>
		/// When the mouse is released finish the shape and report its coordinates.
		/// </summary>
		public override void OnMouseUp(object sender, PInputEventArgs e) {	
			base.OnMouseUp(sender, e);

			this.updateRectangle(e);
			this.endCoord			= getCoordinates(e);
			// The reported corners are the raw start and end coordinates, not ordered into a
			// minimum and maximum.
			if(NewExclude != null) this.NewExclude(this.startCoord, this.endCoord);

			// clear our data
			this.drawShape.Reset();
			drawShape.RemoveAllChildren();
		}
		
		/// <summary>
		/// Updates the rectangle being drawn.
		/// </summary>
		/// <param name="e">the event ruling the update.</param>
		protected void updateRectangle(PInputEventArgs e) {
			PointF mousePosition = e.Position;
			// A drag that has not moved from the start point leaves the previous outline
			// unchanged.
			if (mousePosition.X == this.startPoint.X && mousePosition.Y == this.startPoint.Y) return;
			
			// The path is cleared before each redraw so only one outline shows at a time.
			this.drawShape.Reset();
			drawShape.RemoveAllChildren();
			if(this.rect)
			{
				// Width and height are measured from the mouse minus the offset, so dragging up or
				// left gives negative sizes.
				this.drawShape.AddRectangle(this.startPoint.X, this.startPoint.Y, mousePosition.X - (this.startPoint.X + this.refOffset.X), mousePosition.Y - (this.startPoint.Y + this.refOffset.Y));
			}
			else
			{
				this.drawShape.AddEllipse(this.startPoint.X, this.startPoint.Y, mousePosition.X - (this.startPoint.X + this.refOffset.X), mousePosition.Y - (this.startPoint.Y + this.refOffset.Y));
			}
		}

		/// <summary>
		/// Defines the device which can actuate the drawing of a shape.
		/// </summary>
		/// <returns>true if the current event type is such that it actuate this event handler, otherwise false</returns>
		public override bool DoesAcceptEvent(PInputEventArgs e) {
			
			// Only left-button mouse events start a shape.
			return base.DoesAcceptEvent(e) && e.IsMouseEvent
				&& e.Button == System.Windows.Forms.MouseButtons.Left;
		}
		
		/// <summary>
		/// Extracts live Latitude and Longitude Coordinates as direct FSPoint object.
		/// </summary>
		/// <param name="e">The event containing the latest mouse move position</param>
		/// <returns>FSpoint object containing the current coordinates</returns>
		private FSPoint getCoordinates(PInputEventArgs e) {
			PointF mousePosition = e.Position;
			FSPoint p = new FSPoint();
			// Screen Y grows downward, so a positive offset from the reference lowers the
			// latitude; each map unit is treated as one metre, about 1/111130 of a degree of
			// latitude.
			p.Latitude.Decimal = this.refPoint.Latitude.Decimal - ((mousePosition.Y - this.refOffset.Y) / 111130.55555555556);
			// A degree of longitude shrinks with the cosine of latitude, so the metre divisor is
			// scaled by the latitude just computed for this point.
			p.Longitude.Decimal = this.refPoint.Longitude.Decimal + ((mousePosition.X - this.refOffset.X) / (111319.44444444444 * Math.Cos(FSConvert.DegreesToRadians(p.Latitude.Decimal))));
			return p;
		}
	}
}
