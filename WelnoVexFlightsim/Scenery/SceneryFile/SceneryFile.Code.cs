using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Xml.Linq;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Scenery.SceneryFile
{
    /// <summary>
    /// The project as the simulator SDK's BGL compiler takes it: Code writes the compiler's XML
    /// (FSData) from every object that the BGL compiler builds, CompileBgl runs the compiler on it.
    /// </summary>
    public partial class SceneryFile
    {
        private static readonly Encoding Latin1 = Encoding.GetEncoding("ISO-8859-1");

        /// <summary>
        /// The compiler's XML for the objects that it builds (part 001's ground objects are compiled
        /// by 001 and objects left out of the compile are skipped).
        /// </summary>
        public string Code(FSVersion version, FileType fileType)
        {
            XNamespace xsi = "http://www.w3.org/2001/XMLSchema-instance";
            var root = new XElement("FSData", new XAttribute("version", "9.0"), new XAttribute(XNamespace.Xmlns + "xsi", xsi),
                new XAttribute(xsi + "noNamespaceSchemaLocation", "bglcomp.xsd"),
                Items.Where(i => i.Compiler == FSCompiler.BglComp).SelectMany(i => i.ToXml()));
            return "<?xml version=\"1.0\" encoding=\"ISO-8859-1\"?>" + Environment.NewLine + root;
        }

        /// <summary>
        /// Writes code to outDir\name.xml, compiles it with compilerExe to outDir\name.bgl and returns
        /// the compiler's log (its .log file, else what it printed). A managed compiler runs through
        /// mono when the editor does.
        /// </summary>
        public string CompileBgl(string compilerExe, string outDir, string code, string name)
        {
            Directory.CreateDirectory(outDir);
            string xml = Path.Combine(outDir, name + ".xml"), bgl = Path.Combine(outDir, name + ".bgl"), log = Path.Combine(outDir, name + ".log");
            File.WriteAllText(xml, code, Latin1);
            if (!File.Exists(compilerExe)) return "ERROR: BGL compiler not found: " + compilerExe + Environment.NewLine + "Compilation of " + xml + " failed";
            if (File.Exists(log)) File.Delete(log);
            string args = "\"" + xml + "\" \"" + bgl + "\"";
            var start = new ProcessStartInfo(compilerExe, args);
            if (System.Type.GetType("Mono.Runtime") != null && IsManaged(compilerExe))
                start = new ProcessStartInfo("mono", "\"" + compilerExe + "\" " + args);
            start.UseShellExecute = false;
            start.RedirectStandardOutput = start.RedirectStandardError = true;
            start.CreateNoWindow = true;
            // Mono maps a file's backslashes (MONO_IOMAP), not those of a process's folder.
            start.WorkingDirectory = outDir.Replace('\\', Path.DirectorySeparatorChar);
            using (var process = Process.Start(start))
            {
                var printed = process.StandardOutput.ReadToEndAsync();
                string errors = process.StandardError.ReadToEnd();
                process.WaitForExit();
                return File.Exists(log) ? File.ReadAllText(log) : printed.Result + errors;
            }
        }

        private static bool IsManaged(string exe)
        {
            try { AssemblyName.GetAssemblyName(exe); return true; }
            catch (BadImageFormatException) { return false; }
        }
    }
}
