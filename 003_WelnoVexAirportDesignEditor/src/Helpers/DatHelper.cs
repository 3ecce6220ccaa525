/*
 * Loaders read .dat files from FSEnvironment.VersionFolder into shared collections, and the two
 * save methods write the object lists back one serialized record per line. The loaders share state
 * and so depend on order: Syritia records copy bounds from FSGlobal.StockObjectList, stock records
 * resolve their paths through G.StockFileFolderIndex, and parking specs take G.ColorSettings, so
 * each of those sources must be loaded first.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using AMS.Profile;
using WelnoVex.AirportDesignEditor.ObjectProperties;
using WelnoVex.AirportDesignEditor.Repositories;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using WelnoVex.General;
using WelnoVex.General.Exceptions;
using WelnoVex.General.Interfaces;
using WelnoVex.General.Serializers;

namespace WelnoVex.AirportDesignEditor.Helpers
{
	/// <summary>
	/// Loads and saves the editor's .dat files under FSEnvironment.VersionFolder into the shared
	/// lists held by G, FSGlobal and SYRITIAEnvironment.
	/// </summary>
	public static class DatHelper
	{
		/// <summary>
		/// Rebuilds G.SyritiaObjectDictionary from one record per line, keeping only the first line
		/// for each GUID; a missing file leaves it empty.
		/// </summary>
		public static void LoadSyritiaObjectListFromFile()
		{
			G.SyritiaObjectDictionary.Clear();

			string fileName = FSEnvironment.VersionFolder + "\\syritiaObjectList.dat";
			if (File.Exists(fileName))
			{
				var list = File.ReadAllLines(fileName);
				foreach (var s in list)
				{
					var item = new FSLibraryObjectRecord(s);
					if (!G.SyritiaObjectDictionary.ContainsKey(item.GUID))
					{
						// A GUID that is also a stock object takes that stock record's bounds; if
						// the stock list is not yet loaded, no bounds are copied.
						if (FSGlobal.StockObjectList.ContainsKey(item.GUID))
						{
							FSLibraryObjectRecord masterItem;
							FSGlobal.StockObjectList.TryGetValue(item.GUID, out masterItem);
							item.XMin = masterItem.XMin;
							item.YMin = masterItem.YMin;
							item.XMax = masterItem.XMax;
							item.YMax = masterItem.YMax;
						}
						G.SyritiaObjectDictionary.Add(item.GUID, item);
					}
				}
			}
		}

		/// <summary>
		/// Same rules as LoadSyritiaObjectListFromFile, but reads lines that are already in memory.
		/// </summary>
		public static void LoadSyritiaObjectListFromList(List<string> list)
		{
			G.SyritiaObjectDictionary.Clear();
			foreach (var s in list)
			{
				var item = new FSLibraryObjectRecord(s);
				if (!G.SyritiaObjectDictionary.ContainsKey(item.GUID))
				{
					if (FSGlobal.StockObjectList.ContainsKey(item.GUID))
					{
						FSLibraryObjectRecord masterItem;
						FSGlobal.StockObjectList.TryGetValue(item.GUID, out masterItem);
						item.XMin = masterItem.XMin;
						item.YMin = masterItem.YMin;
						item.XMax = masterItem.XMax;
						item.YMax = masterItem.YMax;
					}
					G.SyritiaObjectDictionary.Add(item.GUID, item);
				}
			}
		}

		/// <summary>
		/// Keeps the first record per GUID and sets its FullPath from G.StockFileFolderIndex by the
		/// record's Library.
		/// </summary>
		public static void LoadStockObjectList()
		{
			FSGlobal.StockObjectList.Clear();
			string fileName = FSEnvironment.VersionFolder + "\\modelList.dat";
			if (File.Exists(fileName))
			{
				var list = File.ReadAllLines(fileName);
				foreach (var s in list)
				{
					var item = new FSLibraryObjectRecord(s);
					if (!FSGlobal.StockObjectList.ContainsKey(item.GUID))
					{
						item.FullPath = G.StockFileFolderIndex.GetPath(item.Library);
						FSGlobal.StockObjectList.Add(item.GUID, item);
					}
				}
			}
		}

		/// <summary>
		/// Com records have no duplicate check; every line becomes an entry.
		/// </summary>
		public static void LoadStockComList()
		{
			FSGlobal.StockComList.Clear();
			string fileName = FSEnvironment.VersionFolder + "\\comList.dat";
			if (File.Exists(fileName))
			{
				var list = File.ReadAllLines(fileName);
				foreach (var s in list)
				{
					var item = new FSComRecord(s);
					FSGlobal.StockComList.Add(item);
				}
			}
		}

		/// <summary>
		/// Skips records named *DELETE* in any letter case, so renaming a record to that marker
		/// drops it from the file on the next save.
		/// </summary>
		public static void SaveSyritiaObjectList()
		{
			string fileName = FSEnvironment.VersionFolder + "\\syritiaObjectList.dat";
			if (File.Exists(fileName))
			{
				// An existing backup is deleted first because File.Move throws when the target
				// exists; the previous file then becomes the single .bak copy.
				string backupFile = fileName + ".bak";
				if (File.Exists(backupFile))
					File.Delete(backupFile);
				File.Move(fileName, fileName + ".bak");
			}
			using (var sw = new StreamWriter(fileName))
			{
				foreach (var kvp in G.SyritiaObjectDictionary)
				{
					if (kvp.Value.Name.ToUpper() != "*DELETE*")
					{
						sw.WriteLine(kvp.Value.SerializeString());
					}
				}
			}
		}

		public static void SaveStockObjectList()
		{
			string fileName = FSEnvironment.VersionFolder + "\\modelList.dat";
			if (File.Exists(fileName))
			{
				string backupFile = fileName + ".bak";
				if (File.Exists(backupFile))
					File.Delete(backupFile);
				File.Move(fileName, fileName + ".bak");
			}
			using (var sw = new StreamWriter(fileName))
			{
				foreach (var kvp in FSGlobal.StockObjectList)
				{
					if (kvp.Value.Name.ToUpper() != "*DELETE*")
					{
						sw.WriteLine(kvp.Value.SerializeString());
					}
				}
			}
		}

		/// <summary>
		/// The bitmap is opened before the file check, so aptSign.bmp is needed even when
		/// signData.dat is absent; every sign is built against that one bitmap.
		/// </summary>
		public static void LoadSignData()
		{
			string fileName = FSEnvironment.VersionFolder + "\\signData.dat";
			var bmp = (Bitmap)Image.FromFile(Path.Combine(Application.StartupPath, "aptSign.bmp"));
			if (File.Exists(fileName))
			{
				var list = File.ReadAllLines(fileName);
				foreach (var s in list)
				{
					var item = new FSSignData(s, bmp);
					SYRITIAEnvironment.SignDataList.Add(item.Ident, item);
				}
			}
		}

		/// <summary>
		/// Reads fixList.dat as a run of binary records, each with a 2-byte kind at offset 0 and a
		/// 4-byte size at offset 2, where size covers the whole record including that header.
		/// </summary>
		public static void LoadStockFixes()
		{
			string fileName = FSEnvironment.VersionFolder + "\\fixList.dat";
			if (File.Exists(fileName))
			{
				var list = File.ReadAllBytes(fileName);
				// The loop moves record by record: after a 40-byte record at offset 0 the next
				// header is read at 40, and reading stops once i reaches Length - 1.
				int k = list.Length - 1;
				for (int i = 0; i < k; )
				{
					int kind = BitConverter.ToInt16(list, i);
					int size = BitConverter.ToInt32(list, i + 2);
					var lineBytes = list.Get(i, size);
					// Every record's raw bytes go into StockFixList whatever its kind, and only
					// the kinds below also build a lookup record.
					FSGlobal.StockFixList.Add(lineBytes);
					switch (kind)
					{
						case 19:
							var vor = new Vor();
							((SceneryBase)vor).Decompile(lineBytes);
							var record = new FSNavRecord
							{
								Ident = vor.Ident,
								Name = vor.Name,
								RegionID = vor.RegionID,
								Position = vor.Position,
								Key = vor.Key
							};
							if (!FSGlobal.StockNavaidList.ContainsKey(record.Key))
								FSGlobal.StockNavaidList.Add(record.Key, record);
							break;
						case 160:
							var tacan = new Tacan();
							((SceneryBase)tacan).Decompile(lineBytes);
							record = new FSNavRecord
							{
								Ident = tacan.TacanIdent,
								Name = tacan.TacanName,
								RegionID = tacan.Region,
								Position = tacan.Position,
								Key = tacan.Key
							};
							if (!FSGlobal.StockNavaidList.ContainsKey(record.Key))
								FSGlobal.StockNavaidList.Add(record.Key, record);
							break;
						case 23:
							var ndb = new Ndb();
							((SceneryBase)ndb).Decompile(lineBytes);
							record = new FSNavRecord
							{
								Ident = ndb.Ident,
								Name = ndb.Name,
								RegionID = ndb.Region,
								Position = ndb.Position,
								Key = ndb.Key
							};
							if (!FSGlobal.StockNavaidList.ContainsKey(record.Key))
								FSGlobal.StockNavaidList.Add(record.Key, record);
							break;
						case 24:
							break;
						case 34:
							var waypoint = new Waypoint();
							((SceneryBase)waypoint).Decompile(lineBytes);
							((SceneryBase)waypoint).Items.Clear();
							var waypointRecord = new FSWaypointRecord
							{
								Ident = waypoint.WaypointIdent,
								Position = waypoint.Position,
								MagVar = waypoint.MagVar,
								RegionID = waypoint.Region,
								WayPoint = waypoint,
								Key = waypoint.Key
							};
							if (!FSGlobal.StockWaypointList.ContainsKey(waypointRecord.Key))
								FSGlobal.StockWaypointList.Add(waypointRecord.Key, waypointRecord);
							break;
					}
					i += size;

				}
			}
		}

		/// <summary>
		/// Keeps a fresh repository and a serializer bound to colors.dat in G and loads through
		/// that serializer; LoadParkingSpecs reads G.ColorSettings, so this must run first.
		/// </summary>
		public static void LoadColorSettings()
		{
			string fileName = FSEnvironment.VersionFolder + "\\colors.dat";
			G.ColorSettings = new ColorSettingsRepository();
			G.ColorSettingsSerializer = new PersistSeparatedValueDatRepository<ColorDataRecord> { FileName = fileName };
			G.ColorSettings.LoadFromFile(G.ColorSettingsSerializer);
		}

		/// <summary>
		/// The handler's list is also handed to AirlineCodesEditorGUI.Airlines, so that editor
		/// works on the same list.
		/// </summary>
		public static void LoadParkingSpecs()
		{
			var fileName = FSEnvironment.VersionFolder + "\\parkingSpecs.dat";
			G.AirlineSettings = new SYRITIAParkingSpecHandler(fileName, G.ColorSettings);
			Flightsim.UITypeEditors.AirlineCodesEditorGUI.Airlines = G.AirlineSettings.List;
		}

		/// <summary>
		/// Lines starting with a semicolon are skipped, and there is no existence check, so
		/// File.ReadAllLines throws if stockFolders.dat is missing.
		/// </summary>
		public static void LoadStockFoldersList()
		{
			G.StockFolderList = new List<string>();
			foreach (string line in File.ReadAllLines(FSEnvironment.VersionFolder + "\\stockFolders.dat"))
			{
				if (line.StartsWith(";"))
					continue;
				// Paths.FsPath is joined with no separator and the result is lowercased: FsPath
				// C:\FS\ with the line World gives c:\fs\scenery\world\scenery\.
				G.StockFolderList.Add(string.Format("{0}Scenery\\{1}\\scenery\\", Paths.FsPath, line).ToLower());
			}
		}

		public static void LoadTaxiLinkDefaults()
		{
			var fileName = Path.Combine(FSEnvironment.VersionFolder, "taxiLinkDefaults.dat");
			G.TaxiLinkDefaults = new TaxiLinkDefaultSettingsList(fileName);
		}

		public static void LoadUserDatFiles()
		{
			LoadSyritiaObjectListFromFile();
			LoadColorSettings();
			LoadParkingSpecs();
			LoadTaxiLinkDefaults();
		}

	}
}
