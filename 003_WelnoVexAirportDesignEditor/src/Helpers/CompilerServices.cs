/*
 * Compiles the project's custom ground polygons and lines into one output file through the
 * SYRITIA_GroundPolys library, and answers simple questions about what a project needs compiling.
 * CompileCustomGroundObjects picks the valid items and builds a list of string arguments: output
 * path, airport reference point, target version and a version folder or compiler path. It passes
 * each item to the library with GP_Create, then calls GP_Compile with that list. The library
 * replies through two events whose handlers write to static fields shared with the compile method.
 * That state is reset at the start of each compile, so overlapping calls would share it.
 */
using SYRITIA_GroundPolys;
using AMS.Profile;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Interface;
using WelnoVex.Flightsim.Scenery;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Types;
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    public static class CompilerServices
    {
        /// <summary>
        /// In this file it only records failed folder-access checks.
        /// </summary>
        static readonly TracerX.Logger logger = TracerX.Logger.GetLogger("CompilerServices");
        /// <summary>
        /// Raised once per item during a compile with a whole-number percentage. The empty-delegate
        /// default lets it be raised without a null check.
        /// </summary>
        public static event ProgressEventHandler ProgressChanged = delegate { };

        // Custom Ground variables
        private static bool customGroundObjectCompileResult;
        /// <summary>
        /// Set by the edit handler when the library reports -1; the compile loop checks it after
        /// each GP_Create.
        /// </summary>
        private static bool customGroundObjectCompileCancelled;
        /// <summary>
        /// The item most recently handed to GP_Create; the edit handler deserializes into whatever
        /// item this holds when the event arrives.
        /// </summary>
        private static ICustomGroundObject customGroundObject;
        /// <summary>
        /// Arguments for GP_Compile in a fixed order: file name, "lat|lon|alt", target version,
        /// folder or compiler path, then any confirm data the edit handler appends.
        /// </summary>
        private static List<string> output;
        private static System.ComponentModel.BackgroundWorker bgw;
        private static List<SceneryBase> foundItems;
        private static SYRITIA_GroundPolys.SYRITIA_GroundPolys customGroundObjectLib;
        private static WelnoVex.General.Messaging.MessageArgs result;

        /// <summary>
        /// Compiles the custom ground objects into a Airport Design.GP format file
        /// </summary>
        /// <param name="fileName">FileName to write to</param>
        public static WelnoVex.General.Messaging.MessageArgs CompileCustomGroundObjects(string fileName)
        {
            // Removes an old output file first, so a file found afterwards comes from this
            // compile.
            if (File.Exists(fileName))
            {
                File.Delete(fileName);
            }

            foundItems = new List<SceneryBase>();    
            bool invalidItem = false;

            foreach (var item in FSEnvironment.SceneryFile.Items)
            {
                // Only SYRITIA-compiled items of the custom poly or line type are gathered;
                // everything else in the scenery file is ignored here.
                if (item.Compiler == SceneryFile.FSCompiler.SYRITIA)
                {
                    if (item.Type == Flightsim.Enumerations.SceneryObjectType.CustomGroundPoly | item.Type == Flightsim.Enumerations.SceneryObjectType.CustomGroundLine)
                    {
                        ICustomGroundObject gpObject = item as ICustomGroundObject;
                        // Invalid items are left out of the compile but remembered, so one warning
                        // covers all of them.
                        if (!gpObject.IsValid)
                        {
                            invalidItem = true;
                        }
                        else
                        {
                            foundItems.Add(item);
                        }
                    }
                }
            }

            if (invalidItem)
            {
                MessageBox.Show("There are one or more custom GP Objects in the project that have invalid data.  This is probably due to a bug which we are trying to fix.  These objects will be excluded from the compile.  When the compile is finished please go to Lists > GP Objects and delete any invalid objects.  You will then need to replace them with new objects", "Invalid Custom Ground Objects", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }

            // if no custom objects return
            if (foundItems.Count == 0)
            {
                // Also reached when every matching item was invalid. The library is never created
                // in that case.
                return new WelnoVex.General.Messaging.MessageArgs()
                {
                    Message = "No Custom Ground Polys",
                    Status = WelnoVex.General.Messaging.MessageType.Warn
                };
            }

            // setup Ground Poly object
            customGroundObjectLib = new SYRITIA_GroundPolys.SYRITIA_GroundPolys();
            // A new library instance is made and wired up on every call. The handlers are removed
            // again after GP_Compile.
            customGroundObjectLib.GP_ConfirmCompile += new SYRITIA_GroundPolys.SYRITIA_GroundPolys.GP_ConfirmCompileEventHandler(CustomGroundObjectLibGPConfirmCompile);
            customGroundObjectLib.GP_ConfirmEdit += new SYRITIA_GroundPolys.SYRITIA_GroundPolys.GP_ConfirmEditEventHandler(CustomGroundObjectLibGpConfirmEdit);

            output = new List<string>();
            output.Add(fileName); // so written to the same folder as the output AI file
            // Altitude is sent in meters; for example, 328.084 ft / 3.2808399 ≈ 100 m. Meter
            // values pass through unchanged.
            double altitude = FSEnvironment.CurrentAirport.Altitude;
            if (Flightsim.Common.DefinedUnits.Altitude == Flightsim.Enumerations.AltitudeUnits.Feet)
                altitude = altitude / 3.2808399200439453; // meters
            // Both coordinates are sent in radians, joined with '|' and followed by the altitude.
            output.Add(FSEnvironment.CurrentAirport.ARP.Latitude.Radians + "|" + FSEnvironment.CurrentAirport.ARP.Longitude.Radians + "|" + altitude);
            output.Add(FSEnvironment.TargetVersion.ToString());
            // The fourth argument depends on the target: the version folder for FS9 and FS2002, or
            // a compiler path from settings for P32–P35. A missing setting defaults to an empty
            // string.
            switch (FSEnvironment.TargetVersion)
            {
                case Flightsim.Enumerations.FSVersion.FS9:
                case Flightsim.Enumerations.FSVersion.FS2002:
                    output.Add(FSEnvironment.VersionFolder); // for XML shapes FS9 or FS2002
                    break;
                case Flightsim.Enumerations.FSVersion.P32:
                    output.Add(G.Settings.GetValue("PATHS", "P32CompilerPath", string.Empty).ToString());
                    break;
                case Flightsim.Enumerations.FSVersion.P33:
                    output.Add(G.Settings.GetValue("PATHS", "P33CompilerPath", string.Empty).ToString());
                    break;
                case Flightsim.Enumerations.FSVersion.P34:
                    output.Add(G.Settings.GetValue("PATHS", "P34CompilerPath", string.Empty).ToString());
                    break;
                case Flightsim.Enumerations.FSVersion.P35:
                    output.Add(G.Settings.GetValue("PATHS", "P35CompilerPath", string.Empty).ToString());
                    break;
                default:
                    output.Add(string.Empty); // should never execute this.
                    break;
            }
            // Both flags are reset so results from an earlier compile cannot leak into this one.
            customGroundObjectCompileCancelled = false;
            customGroundObjectCompileResult = false;

            result = new WelnoVex.General.Messaging.MessageArgs();

            int i = 0;
            foreach (SceneryBase foundItem in foundItems)
            {
                i++;
                // Integer percentage of items handed over so far; with 3 items the values are 33,
                // 66 and 100.
                int progress = i * 100 / foundItems.Count;
                ProgressChanged(progress);
                // Assigned before GP_Create so that an edit confirmation raised for this item
                // deserializes into the right object.
                customGroundObject = (ICustomGroundObject)foundItem;
                // load object into lib with passed data!!! (for-each object)
                customGroundObjectLib.GP_Create(customGroundObject.SerializeForGpUpdate());

                // Cancellation is checked after each item, and the method returns before
                // GP_Compile is ever called.
                if (customGroundObjectCompileCancelled)
                {
                    result.Message = "Custom Ground Compile canceled";
                    result.Status = WelnoVex.General.Messaging.MessageType.Info;
                    return result;
                }
            }

            // setup data call
            DataObject saveData = new DataObject(output.ToArray());

            string targetLocationDrive = Path.GetDirectoryName(fileName);

            // Perform compile
            customGroundObjectLib.GP_Compile(saveData);

            customGroundObjectLib.GP_ConfirmCompile -= CustomGroundObjectLibGPConfirmCompile;
            customGroundObjectLib.GP_ConfirmEdit -= CustomGroundObjectLibGpConfirmEdit;

            // Stays false if the library never raised GP_ConfirmCompile, and that is reported as a
            // failure; the value is reset before each compile.
            if (customGroundObjectCompileResult)
            {
                result.Message = "Custom Ground Compile OK";
                result.Status = WelnoVex.General.Messaging.MessageType.Success;
            }
            else
            {
                result.Message = "Custom Ground Compile failed";
                result.Status = WelnoVex.General.Messaging.MessageType.Info;
            }
            return result;
        }

        /// <summary>
        /// A bConfirm of -1 means the user cancelled. Any other value loads the library's data back
        /// into the current item and appends that item's confirm data to the compile arguments.
        /// </summary>
        private static void CustomGroundObjectLibGpConfirmEdit(int bConfirm, DataObject saveData)
        {
            if (bConfirm == -1)
            {
                customGroundObjectCompileCancelled = true;
            }
            else
            {
                customGroundObject.DeSerializeFromGpEditor(saveData);
                output.AddRange(customGroundObject.GpConfirmEditData);
            }
        }

        private static void CustomGroundObjectLibGPConfirmCompile(bool bConfirm)
        {
            // The library's verdict; CompileCustomGroundObjects reads it after GP_Compile returns
            // to choose its success or failure message.
            customGroundObjectCompileResult = bConfirm;
        }

        /// <summary>
        /// Does a basic test to see if the compile folder is writeable.  Creates a temporary file then deletes it if no exception is thrown
        /// </summary>
        public static bool CompileToLocationIsAccessible(string testFolder)
        {
            // Any exception from writing or deleting the probe file counts as not accessible. The
            // folder and exception are logged as a warning instead of being rethrown.
            try
            {
                // construct a test file name
                string testFile = Path.Combine(testFolder, "pNQ4VoEm.dat");
                File.WriteAllText(testFile, ",DC$uEN8");
                File.Delete(testFile);
                return true;

            }
            catch (Exception ex)
            {
                StringBuilder msg = new StringBuilder();
                msg.AppendLine("Compile location not accessible");
                msg.AppendLine($"Folder:- {testFolder}");
                msg.Append(ex.ToString());
                msg.AppendLine();
                logger.Warn(msg.ToString());
                return false;
            }
        }

        public static bool ProjectHasTerrainObjects()
        {
            return U.ProjectHasTerrainElements();
        }

        /// <summary>
        /// Broader than the compile filter: it ignores the item's compiler and validity and returns
        /// on the first poly or line found.
        /// </summary>
        public static bool ProjectHasCustomGpObjects()
        {
            foreach (var item in FSEnvironment.SceneryFile.Items)
            {
                if (item.Type == Flightsim.Enumerations.SceneryObjectType.CustomGroundPoly | item.Type == Flightsim.Enumerations.SceneryObjectType.CustomGroundLine)
                {
                    return true;
                }
            }
            return false;
        }

        public static bool ProjectHasPreLoadProperties()
        {
            // True when either pre-load option is set on the scenery file.
            return FSEnvironment.SceneryFile.RevisedAltitude || FSEnvironment.SceneryFile.CreateStub;
        }

        /// <summary>
        /// Only ever sets a flag to true and never clears one. Path and Fence mark terrain, custom
        /// poly and line mark GP, and every other type marks the airport for compiling.
        /// </summary>
        public static void UpdateConditionalCompileFlags(SceneryBase sceneryObject)
        {
            switch (sceneryObject.Type)
            {
                case Flightsim.Enumerations.SceneryObjectType.Path:
                case Flightsim.Enumerations.SceneryObjectType.Fence:
                    G.CurrentProjectSettings.CompileTerrain = true;
                    break;

                case Flightsim.Enumerations.SceneryObjectType.CustomGroundPoly:
                case Flightsim.Enumerations.SceneryObjectType.CustomGroundLine:
                    G.CurrentProjectSettings.CompileGP = true;
                    break;

                default:
                    G.CurrentProjectSettings.CompileAirport = true;
                    break;
            }
        }



    }
}
