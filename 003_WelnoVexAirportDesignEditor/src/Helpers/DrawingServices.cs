using System.Collections.Generic;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using System.Linq;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Types;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Helpers
{
	public static class DrawingServices
	{
		/// <summary>The shapes that the object and its items draw with: an approach is drawn by its legs.</summary>
		public static List<SYRITIAShapeBase> ShapesOf(SceneryBase sceneryObject)
		{
			var found = new List<SYRITIAShapeBase>();
			var items = new Stack<SceneryBase>(new[] { sceneryObject });
			while (items.Count > 0)
			{
				var item = items.Pop();
				if (item.Tag is SYRITIAShapeBase) found.Add((SYRITIAShapeBase)item.Tag);
				item.Items.ForEach(items.Push);
			}
			return found;
		}

		public static void CreateShape(SceneryBase sceneryObject)
		{
			// Tag must hold an SYRITIAShapeBase or be null, otherwise the cast throws.
			var oldShape = (SYRITIAShapeBase)sceneryObject.Tag;
			if (oldShape != null)
			{
				// The previous shape is taken off its layer and unlinked, so it does not stay
				// drawn beside a new one.
				G.Layers.RemoveShapeFromLayer(oldShape);
				sceneryObject.Tag = null;
			}
			switch (sceneryObject.Type)
			{
				case SceneryObjectType.Airport:
					break;
				case SceneryObjectType.AerodromeBoundary:
					break;
				case SceneryObjectType.Runway:
					new SYRITIARunway((AirportRecord.Runway)sceneryObject);
					break;
				case SceneryObjectType.ControlTower:
					new SYRITIATower((AirportRecord.Tower)sceneryObject);
					break;
				case SceneryObjectType.TaxiwayParking:
					new SYRITIAParking((AirportRecord.TaxiwayParking)sceneryObject, G.AirlineSettings);
					break;
				case SceneryObjectType.Start:
					new SYRITIAStart((AirportRecord.Start)sceneryObject);
					break;
				case SceneryObjectType.Helipad:
					new SYRITIAHelipad((AirportRecord.Helipad)sceneryObject);
					break;
				case SceneryObjectType.Windsock:
					if (sceneryObject is SceneryObject) new SYRITIAWindsock((SceneryObject)sceneryObject);
					break;
				case SceneryObjectType.TaxiwayPoint:
					new SYRITIATaxiPoint((AirportRecord.TaxiwayPoint)sceneryObject, false);
					break;
				case SceneryObjectType.TaxiwayPath:
					createTaxipath((AirportRecord.TaxiwayPath)sceneryObject);
					break;
				case SceneryObjectType.TaxiwaySign:
					new SYRITIATaxisign((AirportRecord.TaxiwaySign)sceneryObject);
					break;
				case SceneryObjectType.Apron:
					new SYRITIAApron((AirportRecord.Apron)sceneryObject);
					break;
				case SceneryObjectType.ApronEdgeLights:
					new SYRITIAEdgeLights((AirportRecord.EdgeLights)sceneryObject);
					break;
				case SceneryObjectType.Jetway:
					new SYRITIAJetway((AirportRecord.Jetway)sceneryObject);
					break;
				case SceneryObjectType.Fence:
				case SceneryObjectType.FenceBlast:
				case SceneryObjectType.FenceClamp:
				case SceneryObjectType.FenceNoClamp:
					// The fence shape builds its vertices and edges from the record's items.
					var fence = new SYRITIAFence((AirportRecord.Fence)sceneryObject);
					fence.LoadVertexList();
					fence.Draw(DrawType.Normal);
					break;
				case SceneryObjectType.Vor:
					new SYRITIAVor((Vor)sceneryObject);
					break;
				case SceneryObjectType.Ils:
				case SceneryObjectType.Vor42:
					new SYRITIAIls((Vor)sceneryObject);
					break;
				case SceneryObjectType.Dme:
					new SYRITIADme((DME)sceneryObject);
					break;
				case SceneryObjectType.Glideslope:
					new SYRITIAGlideSlope((GlideSlope)sceneryObject);
					break;
				case SceneryObjectType.Ndb:
					new SYRITIANdb((Ndb)sceneryObject);
					break;
				case SceneryObjectType.Tacan:
					new SYRITIATacan((Tacan)sceneryObject);
					break;
				case SceneryObjectType.Marker:
					new SYRITIAMarker((Marker)sceneryObject);
					break;
				case SceneryObjectType.Waypoint:
					new SYRITIAWaypoint((Waypoint)sceneryObject);
					break;
				case SceneryObjectType.FinalLeg:
				case SceneryObjectType.MissedLeg:
				case SceneryObjectType.TRANSITIONLEG:
				case SceneryObjectType.DmeArc:
					// A leg is drawn from the end of the leg before it (legStart) to its own fix.
					var element = new SYRITIAApproachElement(sceneryObject, legStart(sceneryObject));
					sceneryObject.Tag = element;
					G.Layers.AssignLayer(element);
					break;
				case SceneryObjectType.Approach:
					// The approach is drawn by its legs; its own node is what selects and deletes it.
					sceneryObject.Tag = new SYRITIAShapeBase { SceneryObject = sceneryObject, ShapeType = ShapeType.Approach };
					G.Layers.AssignLayer((SYRITIAShapeBase)sceneryObject.Tag);
					break;
				// The placed objects are SceneryObject records holding the library object, effect,
				// building or trigger as their item, whose own Type is the same kind.
				case SceneryObjectType.LibraryObject:
					if (sceneryObject is SceneryObject) new SYRITIALibraryObject((SceneryObject)sceneryObject);
					break;
				case SceneryObjectType.Effect:
					if (sceneryObject is SceneryObject) new SYRITIAEffect((SceneryObject)sceneryObject);
					break;
				case SceneryObjectType.GenericBuilding:
					if (sceneryObject is SceneryObject) new SYRITIAGenericBuilding((SceneryObject)sceneryObject);
					break;
				case SceneryObjectType.Trigger:
					if (sceneryObject is SceneryObject) new SYRITIATrigger((SceneryObject)sceneryObject);
					break;
				case SceneryObjectType.ShapePolygon:
					new SYRITIAShapePoly((ShapePoly)sceneryObject);
					break;
				case SceneryObjectType.Image:
					new SYRITIABackGroundImage((BackGroundImage)sceneryObject);
					break;
				case SceneryObjectType.Label:
					new SYRITIAComment((Comment)sceneryObject);
					break;
				case SceneryObjectType.GuideLine:
					new SYRITIAGuide((Guide)sceneryObject);
					break;
				case SceneryObjectType.HelperShape:
					new SYRITIAHelperShape((HelperShape)sceneryObject);
					break;
				case SceneryObjectType.PositionMarker:
					new SYRITIAPositionMarker((PositionMarker)sceneryObject);
					break;
				case SceneryObjectType.CustomGroundPoly:
					new SYRITIACustomGroundPoly((CustomGroundPoly)sceneryObject);
					break;
				case SceneryObjectType.CustomGroundLine:
					new SYRITIACustomGroundLine((CustomGroundLine)sceneryObject);
					break;
				case SceneryObjectType.ExclusionRectangle:
					new SYRITIAExclusionRectangle((ExclusionRectangle)sceneryObject);
					break;
			}
		}

		/// <summary>
		/// A taxi path joins the shapes of its end points (a parking spot's for a parking path),
		/// made first where they have none yet, and each end lists the path among its links.
		/// </summary>
		private static void createTaxipath(AirportRecord.TaxiwayPath path)
		{
			SceneryBase start = U.GetTaxiPointList().FirstOrDefault(p => p.Index == path.PathStart);
			SceneryBase end = path.PathType == TaxiPathType.Parking
				? FSEnvironment.CurrentAirport?.Items.Where(c => c.Type == SceneryObjectType.TaxiwayParkingCollection)
					.SelectMany(c => c.Items).OfType<AirportRecord.TaxiwayParking>().FirstOrDefault(p => p.Index == path.PathEnd)
				: U.GetTaxiPointList().FirstOrDefault(p => p.Index == path.PathEnd);
			if (start == null || end == null) return;
			if (start.Tag == null) CreateShape(start);
			if (end.Tag == null) CreateShape(end);
			var startNode = (SYRITIAShapeBase)start.Tag;
			var endNode = (SYRITIAShapeBase)end.Tag;
			var shape = new SYRITIATaxipath(path, startNode, endNode);
			startNode.Items.Add(shape);
			endNode.Items.Add(shape);
			startNode.Draw(DrawType.Normal);
			endNode.Draw(DrawType.Normal);
		}

		private static FSPoint legStart(SceneryBase leg)
		{
			var approach = leg.Parent as AirportRecord.Approach ?? leg.Parent?.Parent as AirportRecord.Approach;
			var airport = approach?.Parent as Airport;
			if (airport == null) return new FSPoint();
			// A leg starts at the fix of the leg before it in its list; the first at its own fix.
			var previous = leg.Parent.Items.TakeWhile(l => l != leg).OfType<Leg>().LastOrDefault() ?? (Leg)leg;
			return U.GetFixPosition(airport, previous);
		}
	}
}
