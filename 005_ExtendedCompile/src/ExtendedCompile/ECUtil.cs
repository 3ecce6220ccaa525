/*
 * Builds FS9 scenery BGL files from an airport design, with every step sharing one set of static
 * fields. SetFileLocation asks for the target file, fills BglPath and BaseName, refuses a locked
 * BGL and clears earlier outputs. PreCompileChecks then tidies InputAirport in place. Each Create
 * method replaces OutputFile with a filtered copy of InputFile or InputAirport and hands it to
 * CompileBgl, which runs bglcomp.exe and shows its output when warnings or errors appear. Most
 * Create methods build that copy from a header-only airport made by SetupAirport, a delete record
 * and selected items.
 */
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.IO;
using System;

using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Enumerations;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using AMS.Profile;
using WelnoVex.AirportDesignEditor;

namespace ExtendedCompile
{
    public static class ECUtil
    {
        /// <summary>
        /// InputFile and InputAirport hold the design being compiled. OutputFile is what CompileBgl
        /// actually compiles; every Create method replaces it, so it only reflects the most recent
        /// build.
        /// </summary>
        public static SceneryFile InputFile = new SceneryFile();
        public static SceneryFile OutputFile = new SceneryFile();
        public static Airport InputAirport = new Airport();
        /// <summary>
        /// SetupAirport rebuilds this on each call, so items added for one build never carry over
        /// into the next.
        /// </summary>
        public static Airport OutputAirport = new Airport();
        public static Ini SYRITIASettings;
        public static Ini ECSettings;
        /// <summary>
        /// Once SetFileLocation succeeds, BglPath ends with a backslash. Every output path is
        /// BglPath + BaseName + suffix + extension, so both fields must be set before any Create
        /// method runs.
        /// </summary>
        public static string BaseName = string.Empty;
        public static string BglPath = string.Empty;
        /// <summary>
        /// Each CheckModelFiles call recreates this list of the model copies placed in BglPath.
        /// </summary>
        public static List<string> ModelFileList;
        /// <summary>
        /// This is joined directly to "bglcomp.exe", so it has to end with a path separator.
        /// </summary>
        public static string FS9CompilerPath;

        /// <summary>
        /// Replaced with a new instance each time CompileBgl has output to show.
        /// </summary>
        private static WelnoVex.AirportDesignEditor.CompilerOutput cout = new WelnoVex.AirportDesignEditor.CompilerOutput();

        //******************************************************
        public static void RemoveExistingFiles()
        {
            // Deletes the .bgl and .xml for the base name and for the _OBJ, _APR, _SGN, _TXN and
            // _APN builds, each only if it exists. The _ALT file is written to the preload folder
            // and is not touched here.
            var file = BglPath + BaseName;
            var fout = file + ".bgl";
            if (File.Exists(fout)) File.Delete(fout);
            fout = file + ".xml";
            if (File.Exists(fout)) File.Delete(fout);

            fout = file + "_OBJ.bgl";
            if (File.Exists(fout)) File.Delete(fout);
            fout = file + "_OBJ.xml";
            if (File.Exists(fout)) File.Delete(fout);

            fout = file + "_APR.bgl";
            if (File.Exists(fout)) File.Delete(fout);
            fout = file + "_APR.xml";
            if (File.Exists(fout)) File.Delete(fout);

            fout = file + "_SGN.bgl";
            if (File.Exists(fout)) File.Delete(fout);
            fout = file + "_SGN.xml";
            if (File.Exists(fout)) File.Delete(fout);

            fout = file + "_TXN.bgl";
            if (File.Exists(fout)) File.Delete(fout);
            fout = file + "_TXN.xml";
            if (File.Exists(fout)) File.Delete(fout);

            fout = file + "_APN.bgl";
            if (File.Exists(fout)) File.Delete(fout);
            fout = file + "_APN.xml";
            if (File.Exists(fout)) File.Delete(fout);
        }
        //*************************************************
        public static bool SetFileLocation()
        {
            // The designer initials default to "SYRITIA" when the setting is absent.
            var ids = SYRITIASettings.GetValue("GENERAL", "designerInitials", "SYRITIA");
            var fileName = string.Empty;
            // An unsaved design is named "new", so a name is built from the ICAO and the designer
            // initials, e.g. "EGLL_SYRITIA9_AB".
            if (InputFile.Name.ToLower() == "new")
                fileName = InputAirport.ICAO + "_SYRITIA9_" + ids.ToUpper();
            else
                fileName = Path.GetFileNameWithoutExtension(InputFile.Name);

            // The dialog opens in the last used transfer folder. Without one it falls back to the
            // FS path setting, and then to the version folder's work subfolder.
            var sd = new SaveFileDialog
            {
                InitialDirectory = SYRITIASettings.GetValue("PATHS", "transferPath", SYRITIASettings.GetValue("PATHS", "fsPath", FSEnvironment.VersionFolder + "\\work\\")),
                Filter = "Bgl|*bgl",
                FileName = fileName
            };
            var result = sd.ShowDialog();
            // On cancel the method returns false and BglPath and BaseName keep their earlier
            // values.
            if (result == DialogResult.Cancel) return false;

            var fn = sd.FileName;
            var fi = new FileInfo(fn);
            // The chosen folder is saved as transferPath, so the next dialog opens there.
            SYRITIASettings.SetValue("PATHS", "transferPath", fi.DirectoryName);

            BglPath = fi.DirectoryName + "\\";

            // BaseName is taken from the chosen file name with NthField on "." and is later
            // combined with suffixes such as "_OBJ" and extensions such as ".bgl".
            BaseName = fi.Name.NthField(".", 1);

            // The lock check runs before RemoveExistingFiles, so a BGL that is in use is not
            // deleted. A false result here, like a cancelled dialog, tells the caller to stop.
            if (CheckFS9Running()) return false;
            RemoveExistingFiles();
            return true;
        }
        //*****************************************************
        public static bool CheckFS9Running()
        {
            // Only the base .bgl is checked; suffixed outputs such as _OBJ are not tested for
            // locks.
            var fileName = BglPath + BaseName + ".bgl";
            if (File.Exists(fileName))
            {
                try
                {
                    // Opening with FileShare.None throws IOException while another process holds
                    // the file open. That is how an open simulator is detected; the stream is
                    // closed at once.
                    using (var s = File.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.None)) { }
                }
                catch (IOException)
                {
                    var msg = "This file is in use and cannot be updated. Make sure\r\n" +
                               FSEnvironment.TargetVersion + " is closed before Compiling. The Compile is Cancelled";
                    MessageBox.Show(msg, "File in Use",
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Hand);
                    // True here means the file is busy, the opposite sense of the other bool
                    // results in this class.
                    return true;
                }
            }
            return false;
        }
        //******************************************************
        public static bool CheckModelFiles()
        {
            //copy any models into the folder of the bgl being created
            ModelFileList = new List<string>();
            // ok turns false on any missing model. The loop still continues, so every model that
            // does exist is copied.
            var ok = true;
            foreach (var item in InputFile.Items)
            {
                if (item.Type == SceneryObjectType.Model)
                {
                    var mdl = (Model)item;
                    // fi is only used for the file name; building a FileInfo does not require the
                    // file to exist.
                    var fi = new FileInfo(mdl.SourceFile);
                    
                    if (!File.Exists(mdl.SourceFile))
                    {
                        var msg = string.Format("Model File {0} Not Found \r\nand will not be compiled", mdl.SourceFile);
                        MessageBox.Show(msg, "Missing Model File", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        ok = false;
                        continue;
                    }
                    // The copy goes to BglPath under the model's own file name and overwrites. Two
                    // models with the same file name from different folders end up as one file,
                    // with the later one winning.
                    var ns = BglPath + fi.Name;
                    File.Copy(mdl.SourceFile, ns,true);
                    ModelFileList.Add(ns);
                }
            }
            return ok;
        }
        //******************************************************
        public static void CreateAltitudeBgl()
        {
            // The default preload folder is the FS path plus Scenery\World\Scenery. It is used
            // unless PreLoadPath is set.
            var fsPath = SYRITIASettings.GetValue("PATHS", "FsPath", FSEnvironment.VersionFolder);
            if (!fsPath.EndsWith("\\")) fsPath += "\\";
            fsPath += "Scenery\\World\\Scenery\\";
            var preload = SYRITIASettings.GetValue("PATHS", "PreLoadPath", fsPath);
            if (!preload.EndsWith("\\")) preload += "\\";
            // Compiles an airport that has only the header fields from SetupAirport. It is written
            // as BaseName_ALT into the preload folder rather than BglPath, and the compile result
            // is not returned.
            OutputFile = new SceneryFile();
            SetupAirport();
            OutputFile.Items.Add(OutputAirport);
            CompileBgl(preload, BaseName + "_ALT");
        }
        //****************************************************
        public static bool CreateAllBgl()
        {
            // Assigns the input file itself, not a copy, so the full design is compiled under
            // BaseName.
            OutputFile = InputFile;
            return CompileBgl(BglPath, BaseName);
        }
        //****************************************************
        public static bool CreateAirportBgl()
        {
            OutputFile = new SceneryFile();
            // Only the airport goes in; other top-level items of InputFile are left out.
            OutputFile.Items.Add(InputAirport);
            return CompileBgl(BglPath, BaseName);
        }

        //****************************************************
        public static bool CreateAfcadBgl()
        {
            OutputFile = new SceneryFile();
            SetupAirport();
            // This record deletes the stock airport's runways, taxiways, aprons, apron lights,
            // starts, helipads and frequencies; approaches are not on the list.
            var del = new AirportRecord.AirportDelete
            {
                DeleteApronLights = true,
                DeleteAprons = true,
                DeleteFrequencies = true,
                DeleteHelipads = true,
                DeleteRunways = true,
                DeleteStarts = true,
                DeleteTaxiways = true
            };
            OutputAirport.Items.Add(del);
            // Runways, signs, approaches and jetways are dropped, and every other airport item is
            // copied. Example: an airport holding a runway, an apron and a start yields just the
            // apron and the start.
            foreach (var item in InputAirport.Items)
            {
                switch (item.Type)
                {
                    case SceneryObjectType.Runway:
                        break;
                    case SceneryObjectType.Signs:
                        break;
                    case SceneryObjectType.Approach:
                        break;
                    case SceneryObjectType.Jetway:
                        break;
                    default:
                        OutputAirport.Items.Add(item);
                        break;
                }
            }

            OutputFile.Items.Add(OutputAirport);
            
            // Written under BaseName with no suffix. CreateAllBgl, CreateAirportBgl and
            // CreateStrippedAirportBgl use the same name, so running more than one of them
            // replaces the earlier result.
            return CompileBgl(BglPath, BaseName);
        
        }
        //****************************************************
        public static bool CreateObjectsBgl()
        {
            OutputFile = new SceneryFile();
            // Every top-level item except AutogenAirport ones is added by reference.
            foreach (var item in InputFile.Items.Where(item => item.Type != SceneryObjectType.AutogenAirport))
            {
                OutputFile.Items.Add(item);
            }
            var ok = CompileBgl(BglPath, BaseName + "_OBJ");
            return ok;
        }
        //****************************************************
        public static bool CreateApproachesBgl()
        {
            OutputFile = new SceneryFile();
            SetupAirport();
            // Only the stock approaches are deleted. Runways are still copied alongside the
            // approaches, without a runway delete flag.
            var del = new AirportRecord.AirportDelete { DeleteApproaches = true };
            OutputAirport.Items.Add(del);
            foreach (var item in InputAirport.Items)
            {
                switch (item.Type)
                {
                    case SceneryObjectType.Runway:
                        OutputAirport.Items.Add(item);
                        break;
                    case SceneryObjectType.Approach:
                        OutputAirport.Items.Add(item);
                        break;
                }
            }

            OutputFile.Items.Add(OutputAirport);
            
            return CompileBgl(BglPath, BaseName + "_APR");
        }
        //****************************************************
        public static bool CreateSignsBgl()
        {
            OutputFile = new SceneryFile();
            SetupAirport();
            // The delete record is created with no flags set here, so only its defaults apply.
            // Only Signs items are copied.
            var del = new AirportRecord.AirportDelete();
            OutputAirport.Items.Add(del);
            foreach (var item in InputAirport.Items)
            {
                switch (item.Type)
                {
                    case SceneryObjectType.Signs:
                        OutputAirport.Items.Add(item);
                        break;
                }
            }

            OutputFile.Items.Add(OutputAirport);

            return CompileBgl(BglPath, BaseName + "_SGN");
        }
        //****************************************************
        public static bool CreateNetworkBgl()
        {
            OutputFile = new SceneryFile();
            SetupAirport();
            // Runways and taxiways are deleted, but no runways are copied back; only the five
            // taxiway collection types are.
            var del = new AirportRecord.AirportDelete { DeleteTaxiways = true, DeleteRunways = true };
            OutputAirport.Items.Add(del);
            foreach (var item in InputAirport.Items)
            {
                switch (item.Type)
                {
                    case SceneryObjectType.TaxiwaySignCollection:
                        OutputAirport.Items.Add(item);
                        break;
                    case SceneryObjectType.TaxiNameCollection:
                        OutputAirport.Items.Add(item);
                        break;
                    case SceneryObjectType.TaxiwayParkingCollection:
                        OutputAirport.Items.Add(item);
                        break;
                    case SceneryObjectType.TaxiwayPathCollection:
                        OutputAirport.Items.Add(item);
                        break;
                    case SceneryObjectType.TaxiwayPointCollection:
                        OutputAirport.Items.Add(item);
                        break;
                    // The old-format taxiway types are skipped explicitly. Any type not listed
                    // also falls out of the switch without being copied.
                    case SceneryObjectType.TaxiwayPointOld:
                        break;
                    case SceneryObjectType.TaxiwayParkingOld:
                        break;
                    case SceneryObjectType.TaxiwayNameOld:
                        break;
                }
            }

            OutputFile.Items.Add(OutputAirport);
            
            return CompileBgl(BglPath, BaseName + "_TXN");
        }
        //***************************************************
        public static bool CreateApronsBgl()
        {
            OutputFile = new SceneryFile();
            SetupAirport();
            // Copies only aprons and apron light collections, after deleting the stock airport's
            // ones.
            var del = new AirportRecord.AirportDelete { DeleteAprons = true, DeleteApronLights = true };
            OutputAirport.Items.Add(del);
            foreach (var item in InputAirport.Items)
            {
                switch (item.Type)
                {
                    case SceneryObjectType.Apron:
                        OutputAirport.Items.Add(item);
                        break;
                    case SceneryObjectType.ApronLightCollection:
                        OutputAirport.Items.Add(item);
                        break;
                }
            }

            OutputFile.Items.Add(OutputAirport);
           
            return CompileBgl(BglPath, BaseName + "_APN");
        }
        //****************************************************
        public static bool CreateStrippedAirportBgl()
        {
            OutputFile = new SceneryFile();
            SetupAirport();
            // Only frequencies, helipads and starts are deleted. The loop below keeps runways,
            // signs, approaches, jetways, aprons and all taxiway network collections out of the
            // copy and adds everything else.
            var del = new AirportRecord.AirportDelete
            {
                DeleteFrequencies = true,
                DeleteHelipads = true,
                DeleteStarts = true
            };
            OutputAirport.Items.Add(del);
            foreach (var item in InputAirport.Items)
            {
                switch (item.Type)
                {
                    case SceneryObjectType.Runway:
                        break;
                    case SceneryObjectType.Signs:
                        break;
                    case SceneryObjectType.Approach:
                        break;
                    case SceneryObjectType.Jetway:
                        break;
                    case SceneryObjectType.Apron:
                        break;
                    case SceneryObjectType.ApronLightCollection:
                        break;
                    case SceneryObjectType.TaxiNameCollection:
                        break;
                    case SceneryObjectType.TaxiwayParkingCollection:
                        break;
                    case SceneryObjectType.TaxiwayPathCollection:
                        break;
                    case SceneryObjectType.TaxiwayPointCollection:
                        break;
                    case SceneryObjectType.TaxiwaySignCollection:
                        break;
                    default:
                        OutputAirport.Items.Add(item);
                        break;
                }
            }

            OutputFile.Items.Add(OutputAirport);
            
            var ok = CompileBgl(BglPath, BaseName);
            return ok;

        }
        //******************************************************
        public static void SetupAirport() 
        { 
            // Copies only the identification and position fields into a new Airport and discards
            // the previous OutputAirport. Callers must run this before adding delete records or
            // items.
            OutputAirport = new Airport
                                    {
                                        Country = InputAirport.Country,
                                        State = InputAirport.State,
                                        City = InputAirport.City,
                                        AirportName = InputAirport.AirportName,
                                        ICAO = InputAirport.ICAO,
                                        Latitude = InputAirport.Latitude,
                                        Longitude = InputAirport.Longitude,
                                        Altitude = InputAirport.Altitude,
                                        MagVar = InputAirport.MagVar
                                    };
        }
        //******************************************************
        public static bool CompileBgl(string path, string name)
        {
            var ok = true;
            // The FS9 XML from OutputFile.Code is passed to the compiler together with the target
            // folder and name. result is the text the compile call returns.
            var result = OutputFile.CompileBgl(FS9CompilerPath + "bglcomp.exe",
                                                path,
                                                OutputFile.Code(FSVersion.FS9, FileType.Bgl),
                                                name);
            // String.Contains is case-sensitive, so only these exact spellings open the dialog.
            // Warnings alone show the dialog but still return true; "failed!" or "ERROR" make the
            // result false.
            if (result.Contains("failed!") || result.Contains("WARNING") || result.Contains("ERROR"))
            {
                cout = new WelnoVex.AirportDesignEditor.CompilerOutput();
                cout.WriteOutput(result);
                // Loads the XML at path + name + ".xml" alongside the compiler text; ShowDialog
                // blocks until the dialog is closed.
                cout.LoadXml(path + name + ".xml");
                cout.ShowDialog();
                if (result.Contains("failed!") || result.Contains("ERROR"))
                {
                    ok = false;
                }
            }
            return ok;
        }
        //******************************************************
        public static void PreCompileChecks()
        {
            // Does nothing when there is no airport. Otherwise every step edits InputAirport in
            // place, so they must run before the Create methods copy its items.
            if (InputAirport == null) return;
            ReIndexParking();
            CleanAprons();
            CleanEdgeLights();
            CheckTaxiDesignators();
        }
        //******************************************************
        public static void ReIndexParking()
        {
            var points = new List<SceneryBase>();
            // Only the first parking collection is used. points holds references, so changes below
            // land on the airport's own parking records.
            foreach (var item in InputAirport.Items.Where(item => item.Type == SceneryObjectType.TaxiwayParkingCollection))
            {
                points.AddRange(item.Items);
                break;
            }
            var pc = points.Count;
            if (pc == 0) return;
            
            for (var i = 0; i < pc; i++)
            {
                // Each parking's Index becomes its list position, and its editor shape in Tag gets
                // the same index. A Tag that is not a SYRITIAParking throws here, and a null Tag
                // fails on the next line.
                var cur = (AirportRecord.TaxiwayParking)points[i];
                cur.Index = i;
                var asp = (WelnoVex.AirportDesignEditor.Shapes.SYRITIAParking)cur.Tag;
                asp.Index = i;
                var tpc = asp.Items.Count;
                // Every taxipath attached to the parking shape gets PathEnd = i. Example: the
                // parking at position 2 gets Index 2, and both paths ending at it get PathEnd 2,
                // whatever number they held before.
                for (var j = 0; j < tpc; j++)
                {
                    var tp = (WelnoVex.AirportDesignEditor.Shapes.SYRITIATaxipath)asp.Items[j];
                    var pth = (AirportRecord.TaxiwayPath)tp.SceneryObject;
                    pth.PathEnd = i;
                }
            }
        }
        //******************************************************
        public static void CheckTaxiDesignators()
        {
            var points = new List<SceneryBase>();
            // Only the first taxiway path collection is scanned.
            foreach (var item in InputAirport.Items.Where(item => item.Type == SceneryObjectType.TaxiwayPathCollection))
            {
                points.AddRange(item.Items);
                break;
            }
            var pc = points.Count;
            if (pc == 0) return;

            for (var i = 0; i < pc; i++)
            {
                var cur = (AirportRecord.TaxiwayPath)points[i];
                // Non-vehicle paths whose TaxiNameIndex is -1 get index 0; vehicle paths keep -1.
                if (cur.PathType != TaxiPathType.Vehicle && cur.TaxiNameIndex == -1) cur.TaxiNameIndex = 0;
            }
        }
        //******************************************************
        public static void CleanAprons()
        {
            //remove any apron with less than 3 points.
            if (InputAirport.Items == null) return;
            var cnt = InputAirport.Items.Count;
            if (cnt == 0) return;
            // Walks backward so RemoveAt never shifts an entry not yet visited. Example: with
            // 2-point aprons at positions 4 and 7, position 7 is removed first and position 4
            // still refers to the right apron.
            for (var i = cnt-1; i >= 0; i--)
            {
                var item = InputAirport.Items[i];
                if (item.Type != SceneryObjectType.Apron) continue;
                var apr = (AirportRecord.Apron)item;
                // Example: a 3-point apron stays and a 2-point apron is removed.
                if (apr.Items.Count < 3) InputAirport.Items.RemoveAt(i);
            }
        }
        //******************************************************
        public static void CleanEdgeLights()
        {
            // The first edge-light collection's own list, so that a removal changes the airport.
            var points = InputAirport.Items.FirstOrDefault(item => item.Type == SceneryObjectType.ApronLightCollection)?.Items;
            if (points == null) return;
            var pc = points.Count;
            if (pc == 0) return;
            // Runs down to index 0, so every edge-light entry is checked. Entries
            // with fewer than two points cannot form a line.
            for (var i = pc-1; i >= 0; i--)
            {
                // Every entry is cast to EdgeLights; an entry of a different type throws.
                var cur = (AirportRecord.EdgeLights)points[i];
                if (cur.Items.Count < 2) points.RemoveAt(i);
            }
        }
        //***********************************************************
        public static void PostProcessApronEdgeLightProperties()
        {
        }
        //*********************************************************
         public static void RemoveTempModels()
        {
        }
        //*********************************************************
        public static void UpdateApronEdgeLightsRecord(AirportRecord.ApronEdgeLightCollection sourceEdgeLights,
                                                 string sourceBglPath, 
                                                 AirportRecord.ApronEdgeLightCollection destEdgeLights)
        {
            // Patches the compiled BGL in place. The new values come from sourceEdgeLights, while
            // the record's position comes from destEdgeLights.Offset, so that offset must match
            // the file at sourceBglPath.
            var fileByteArray = File.ReadAllBytes(sourceBglPath);
            var offset = destEdgeLights.Offset;
            var brightness = BitConverter.GetBytes(Convert.ToSingle(sourceEdgeLights.Brightness));
            // Brightness is written as a 4-byte float at record offset 16, and the colour as B, G,
            // R, A bytes at offset 12. BitConverter uses the machine's byte order.
            fileByteArray = FSUtil.ReplaceBytes(brightness, fileByteArray, offset + 16);
            fileByteArray = FSUtil.ReplaceBytes(new [] {sourceEdgeLights.LightsColor.B, 
                                                        sourceEdgeLights.LightsColor.G,
                                                        sourceEdgeLights.LightsColor.R,
                                                        sourceEdgeLights.LightsColor.A}, fileByteArray, offset + 12);
            // The vertex and index counts are 16-bit values at offsets 8 and 10, and the 24-byte
            // header is then skipped. Example: a record at 1000 with 3 vertices has vertices at
            // 1024 to 1047 and its first index entry at 1048.
            var intVertexCount = BitConverter.ToInt16(fileByteArray, offset + 8);
            var intIndexCount = BitConverter.ToInt16(fileByteArray, offset + 10);
            offset = offset + 24;
            var vertexList = new ArrayList();
            for (var i = 0; i < intVertexCount; i++, offset = offset + 8)
            {
                var v = ObjectFactory.New(SceneryObjectType.ApronLightVertex, "Vertex " + i.ToString("000"),
                    ByteArray.Get(fileByteArray, offset, 8), offset, new SceneryBase());
                vertexList.Add(v);
            }
            // Each 8-byte index entry gets Separation written as a float over its first 4 bytes;
            // the other 4 bytes are left as they are.
            for (var i = 0; i < intIndexCount; i++, offset = offset + 8)
            {
                var index_flag = sourceEdgeLights.Separation;
                var field5 = BitConverter.GetBytes(Convert.ToSingle(index_flag));
                fileByteArray = FSUtil.ReplaceBytes(field5, fileByteArray, offset);
                
            }
            // The whole file is rewritten, even when no values changed.
            File.WriteAllBytes(sourceBglPath, fileByteArray);
        }
        //******************************************************
        public static AirportRecord.ApronEdgeLightCollection GetApronEdgeLights(Airport airport)
        {
            if (airport == null) return null;
            // Returns the first apron light collection, or null when there is none. Cast is lazy,
            // so only that first match is converted, and it throws if the match is of another
            // type.
            return airport.Items.Where(item => item.Type == SceneryObjectType.ApronLightCollection)
                        .Cast<AirportRecord.ApronEdgeLightCollection>().FirstOrDefault();
        }
    }
}
