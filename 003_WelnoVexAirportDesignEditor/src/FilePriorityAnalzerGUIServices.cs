/*
 * Merges the items of another scenery file into the editor's current scenery file and current
 * airport, both held in FSEnvironment, and then prunes or strips that combined state.
 * UpdateCombinedSceneryFile filters incoming items by distance from the current airport and routes
 * each one by type. Library models go to G.SyritiaObjectDictionary, and an airport with the
 * current ICAO has its components folded into the current airport. Delete records remove whole
 * categories of current-airport items, and the strip methods remove display-only items. A separate
 * list of ident strings can be replaced and searched by index.
 */
using System;
using System.Collections.Generic;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor
{
	class FilePriorityAnalzerGUIServices
	{
		/// <summary>
		/// Ident list read by GetIndexOfItemInIdentList and swapped as a whole through FoundIdents.
		/// </summary>
		List<string> foundIdents = new List<string>();

		
		public FilePriorityAnalzerGUIServices()
		{
		}
		
		public void UpdateCombinedSceneryFile(SceneryFile updateFile, double testDistance)
		{

			// In meters mode the threshold is divided by 3.28084 before comparison, so 3280.84
			// becomes 1000; in any other mode it is used as passed.
			if (DefinedUnits.Dimension == DimensionUnits.Meters)
				testDistance = testDistance / 3.28084f;
			foreach (SceneryBase item in updateFile.Items)
			{
				// Items farther than the threshold from the current airport are skipped, but
				// library objects pass at any distance.
				if (FSCoordMath.DistanceBetweenPoints(FSEnvironment.CurrentAirport.Position, item.Position, FSEnvironment.CoordMathMethod) > testDistance && item.Type != SceneryObjectType.Library)
					continue;
				switch (item.Type)
				{
					case SceneryObjectType.Airport:
						UpdateCombinedAirport((Airport)item);
						break;
					// Bounding polygons from the incoming file are never copied into the combined
					// file.
					case SceneryObjectType.BoundingPolygon:
						break;
					case SceneryObjectType.Library:
						Model updateModel = (Model)item;
						
						if (FSGlobal.DrawDetailedFootprints)
						{
							// Footprint triangles are built only when detailed footprints are on
							// and the footprint database has no entry for this model's GUID.
							if (ModelFootprintDatabaseManager.Get(updateModel.Guid) == null)
							{
								updateModel.GetTriangles(false);
							}
						}
						// hold the object by its guid
						FSLibraryObjectRecord model = new FSLibraryObjectRecord(updateModel.Serialize(updateFile.FileInfo));
						// Library models go into the shared dictionary instead of the scenery item
						// list; the first record seen for a GUID is kept and later ones with the
						// same GUID are ignored.
						if (!G.SyritiaObjectDictionary.ContainsKey(model.GUID))
						{
							G.SyritiaObjectDictionary.Add(model.GUID, model);
						}
						break;
					case SceneryObjectType.Polyline:
					case SceneryObjectType.PolyGon:
					case SceneryObjectType.PolyClosed:
						// A duplicate is skipped, and the items after it in the file are still merged.
						foreach (SceneryBase existing in FSEnvironment.SceneryFile.Items)
						{
							// Compared with every item in the current file, whatever its type.
							if (existing.IsDuplicateOf(item))
								goto nextItem;
						}
						FSEnvironment.SceneryFile.Items.Add(item);
						break;
					case SceneryObjectType.DefineLib:
					case SceneryObjectType.WaterRectangle:
					default:
						// These types are appended with no duplicate check, so merging the same
						// file twice adds them twice.
						FSEnvironment.SceneryFile.Items.Add(item);
						break;
				}
			// Every case reaches this label, so a goto here just moves on to the next incoming
			// item.
			nextItem:;
			}
		}
		
		/// <summary>
		/// The ICAO codes are upper-cased before comparison, so "kjfk" matches "KJFK"; an airport
		/// with another code is appended as a whole item and returns at once.
		/// </summary>
		private void UpdateCombinedAirport(Airport airport)
		{
			if (airport.ICAO.ToUpper() != FSEnvironment.CurrentAirport.ICAO.ToUpper())
			{
				FSEnvironment.SceneryFile.Items.Add(airport);
				return;
			}

			// For the matching airport only its components are merged; the incoming Airport object
			// itself is not added.
			foreach (SceneryBase component in airport.Items)
			{
				switch (component.Type)
				{
					case SceneryObjectType.ApronClosedPolygon:
						// Apron points are appended to the first existing apron polygon, and the
						// merge goes on with the airport's next component.
						foreach (SceneryBase base1 in FSEnvironment.CurrentAirport.Items)
						{
							if (base1.Type == SceneryObjectType.ApronClosedPolygon)
							{
								base1.Items.AddRange(component.Items);
								goto nextComponent;
							}
						}
						FSEnvironment.CurrentAirport.Items.Add(component);
						break;
					case SceneryObjectType.AirportTaxiwayPath:
						// The same first-match rule applies to taxiway paths, parking, closed
						// taxiways, holding positions and labels: the items are appended to the
						// first container of that type, and the next component follows.
						foreach (SceneryBase asbf in FSEnvironment.CurrentAirport.Items)
						{
							if (asbf.Type == SceneryObjectType.AirportTaxiwayPath)
							{
								asbf.Items.AddRange(component.Items);
								goto nextComponent;
							}
						}
						FSEnvironment.CurrentAirport.Items.Add(component);
						break;
					case SceneryObjectType.AirportTaxiwayParking:
						foreach (SceneryBase absbf in FSEnvironment.CurrentAirport.Items)
						{
							if (absbf.Type == SceneryObjectType.AirportTaxiwayParking)
							{
								absbf.Items.AddRange(component.Items);
								goto nextComponent;
							}
						}
						FSEnvironment.CurrentAirport.Items.Add(component);
						break;
					case SceneryObjectType.AirportTaxiwayClosed:
						foreach (SceneryBase asta in FSEnvironment.CurrentAirport.Items)
						{
							if (asta.Type == SceneryObjectType.AirportTaxiwayClosed)
							{
								asta.Items.AddRange(component.Items);
								goto nextComponent;
							}
						}
						FSEnvironment.CurrentAirport.Items.Add(component);
						break;
					case SceneryObjectType.AirportTaxiwayHoldingPosition:
						foreach (SceneryBase astaHp in FSEnvironment.CurrentAirport.Items)
						{
							if (astaHp.Type == SceneryObjectType.AirportTaxiwayHoldingPosition)
							{
								astaHp.Items.AddRange(component.Items);
								goto nextComponent;
							}
						}
						FSEnvironment.CurrentAirport.Items.Add(component);
						break;
					case SceneryObjectType.AirportTaxiwayLabel:
						foreach (SceneryBase astaLabel in FSEnvironment.CurrentAirport.Items)
						{
							if (astaLabel.Type == SceneryObjectType.AirportTaxiwayLabel)
							{
								astaLabel.Items.AddRange(component.Items);
								goto nextComponent;
							}
						}
						FSEnvironment.CurrentAirport.Items.Add(component);
						break;
					case SceneryObjectType.PolyClosed:
						// A duplicate polygon or polyline skips only this component.
						foreach (SceneryBase polyClosed in FSEnvironment.CurrentAirport.Items)
						{
							// Here only items of the same type are checked for duplicates, unlike
							// the file-level check, which looks at all items.
							if (polyClosed.Type == SceneryObjectType.PolyClosed)
							{
								if (polyClosed.IsDuplicateOf(component))
									goto nextComponent;
							}
						}
						FSEnvironment.CurrentAirport.Items.Add(component);
						break;
					case SceneryObjectType.PolyGon:
						foreach (SceneryBase polyGon in FSEnvironment.CurrentAirport.Items)
						{
							if (polyGon.Type == SceneryObjectType.PolyGon)
							{
								if (polyGon.IsDuplicateOf(component))
									goto nextComponent;
							}
						}
						FSEnvironment.CurrentAirport.Items.Add(component);
						break;
					case SceneryObjectType.Polyline:
						foreach (SceneryBase polyLine in FSEnvironment.CurrentAirport.Items)
						{
							if (polyLine.Type == SceneryObjectType.Polyline)
							{
								if (polyLine.IsDuplicateOf(component))
									goto nextComponent;
							}
						}
						FSEnvironment.CurrentAirport.Items.Add(component);
						break;
					// Labels are never merged, matching the types that StripDisplayOnlyAirport
					// removes.
					case SceneryObjectType.FrequencyLabel:
					case SceneryObjectType.Label:
						break;
					default:
						FSEnvironment.CurrentAirport.Items.Add(component);
						break;
				}
			nextComponent:;
			}
		}
		
		/// <summary>
		/// Applies the incoming airport's delete flags to the current airport; each flag removes
		/// every current item of its types. The four taxiway types share one flag, and types with
		/// no case here are kept.
		/// </summary>
		public void ProcessAirportDeleteRecord(Airport airport)
		{
			AirportRecord.AirportDelete delete = airport.DeleteAirport;
			// Walks backward so that removing an item does not shift the indices still to be
			// visited.
			for (int i = FSEnvironment.CurrentAirport.Items.Count - 1; i >= 0; i--)
			{
				SceneryBase item = FSEnvironment.CurrentAirport.Items[i];
				switch (item.Type)
				{
					case SceneryObjectType.ApproachSegment:
						if (delete.DeleteApproaches)
							RemoveAirportItem(item);
						break;
					case SceneryObjectType.ApronClosedPolygon:
						if (delete.DeleteAprons)
							RemoveAirportItem(item);
						break;
					case SceneryObjectType.ApronLights:
						if (delete.DeleteApronLights)
							RemoveAirportItem(item);
						break;
					case SceneryObjectType.Frequency:
						if (delete.DeleteFrequencies)
							RemoveAirportItem(item);
						break;
					case SceneryObjectType.Helipad:
						if (delete.DeleteHelipads)
							RemoveAirportItem(item);
						break;
					case SceneryObjectType.Runway:
						if (delete.DeleteRunways)
							RemoveAirportItem(item);
						break;
					case SceneryObjectType.Start:
						if (delete.DeleteStarts)
							RemoveAirportItem(item);
						break;
					case SceneryObjectType.AirportTaxiwayClosed:
					case SceneryObjectType.AirportTaxiwayParking:
					case SceneryObjectType.AirportTaxiwayPath:
					case SceneryObjectType.AirportTaxiwayHoldingPosition:
						if (delete.DeleteTaxiways)
							RemoveAirportItem(item);
						break;
					case SceneryObjectType.AirportBlastFence:
						if (delete.DeleteBlastFences)
							RemoveAirportItem(item);
						break;
					case SceneryObjectType.AirportBoundaryFence:
						if (delete.DeleteBoundaryFences)
							RemoveAirportItem(item);
						break;
					case SceneryObjectType.ControlTower:
						if (delete.DeleteControlTowers)
							RemoveAirportItem(item);
						break;
					case SceneryObjectType.Jetway:
						if (delete.DeleteJetways)
							RemoveAirportItem(item);
						break;
				}
			}
		}
		
		/// <summary>
		/// ProcessAirportDeleteRecord ignores the returned flag.
		/// </summary>
		private bool RemoveAirportItem(SceneryBase item)
		{
			return FSEnvironment.CurrentAirport.RemoveItem(item);
		}
		
		public void StripDisplayOnlySceneryFile()
		{
			// Counts down so that RemoveAt(i) leaves the unvisited lower indices unchanged.
			for (int i = FSEnvironment.SceneryFile.Items.Count - 1; i >= 0; i--)
				// strip out any fence lines or polyclosed used to surround the original main airport
				if (FSEnvironment.SceneryFile.Items[i].Type == SceneryObjectType.BoundingPolygon)
					FSEnvironment.SceneryFile.Items.RemoveAt(i);
		}

		
		/// <summary>
		/// Removes frequency labels and labels from the current airport, counting down for the same
		/// index reason as above.
		/// </summary>
		public void StripDisplayOnlyAirport()
		{
			for (int i = FSEnvironment.CurrentAirport.Items.Count - 1; i >= 0; i--)
			{
				SceneryBase item = FSEnvironment.CurrentAirport.Items[i];
				switch (item.Type)
				{
					case SceneryObjectType.FrequencyLabel:
					case SceneryObjectType.Label:
						FSEnvironment.CurrentAirport.Items.RemoveAt(i);
						break;
				}
			}
		}
		
		/// <summary>
		/// Linear search with ordinal string equality that returns the first matching position: for
		/// ["A", "B", "B"] and "B" it returns 1, and on no match or an empty list it returns -1.
		/// </summary>
		public int GetIndexOfItemInIdentList(string identToFind)
		{
			int pos = 0;
			foreach(string ident in foundIdents)
			{
				if (ident == identToFind)
					return pos;
				pos ++;
			}
			return -1;
		}

		/// <summary>
		/// The setter replaces the list reference itself; if it is set to null, the foreach in
		/// GetIndexOfItemInIdentList throws a NullReferenceException.
		/// </summary>
		public List<string> FoundIdents {
			get {
				return foundIdents;
			}
			set {
				foundIdents = value;
			}
		}
	}
}
