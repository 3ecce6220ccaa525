using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Helpers
{
	public static class DrawingServices
	{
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
					new SYRITIAWindsock((SceneryObject)sceneryObject);
					break;
			}
		}
	}
}
