using System.Runtime.InteropServices;
using System.Diagnostics;

namespace QuaroBex
{
    /// <summary>
    /// .NET code coverage data collectors.
    /// </summary>
 
    public class dnCoverageValidator32
    {
        /// <summary>
        /// Platform Invoke binds the native library on the first call, so this class can exist in a
        /// process of either bitness. Loading fails only when one of its methods is actually
        /// called.
        /// </summary>
        [DllImport("garbevikDNCVStub32.dll", EntryPoint = "startDataCollection")]
        private static extern void t_startDataCollection();
        [DllImport("garbevikDNCVStub32.dll", EntryPoint = "stopDataCollection")]
        private static extern void t_stopDataCollection();
        /// <summary>
        /// Places a no-op instruction in an IL instruction path.
        /// </summary>
        public static void lineVisit() { ;}

        /// <summary>
        /// Start code coverage data collection.
        /// </summary>
 
        public static void startDataCollection()  { t_startDataCollection(); }

        /// <summary>
        /// Stop code coverage data collection.
        /// </summary>
 
        public static void stopDataCollection()   { t_stopDataCollection(); }
    }

    public class dnCoverageValidator64
    {
        /// <summary>
        /// This class is used only when is64Bit() returns true. That keeps each process from
        /// calling a helper of the wrong bitness.
        /// </summary>
        [DllImport("garbevikDNCVStub64.dll", EntryPoint = "startDataCollection")]
        private static extern void t_startDataCollection();
        [DllImport("garbevikDNCVStub64.dll", EntryPoint = "stopDataCollection")]
        private static extern void t_stopDataCollection();
        /// <summary>
        /// Places a no-op instruction in an IL instruction path.
        /// </summary>
        public static void lineVisit() { ;}

        /// <summary>
        /// Start code coverage data collection.
        /// </summary>
 
        public static void startDataCollection()  { t_startDataCollection(); }

        /// <summary>
        /// Stop code coverage data collection.
        /// </summary>
 
        public static void stopDataCollection()   { t_stopDataCollection(); }
    }


    /// <summary>
    /// This class chooses between the 32-bit and 64-bit collectors at run time.
    /// </summary>
    public class dnCoverageValidator
    {
        private static bool tested64Bit = false;
        private static bool test64Bit = false;

        private static bool is64Bit()
        {
            if (!tested64Bit)               // Only test once.
            {
                // The flag is set before the scan, so the module list is read at most once, and
                // later calls return the cached answer even if other modules load afterwards.
                tested64Bit = true;

                test64Bit = false;          // Assume 32-bit mode.

                Process currentProcess = Process.GetCurrentProcess();
                ProcessModuleCollection moduleSet = currentProcess.Modules;

                foreach (ProcessModule pm in moduleSet)
                {
                    string moduleName = pm.ModuleName.ToLower();
                    // Module names are lowercased before the comparison, so the case of the loaded
                    // file name does not matter. If no module matches, the result stays 32-bit.
                    if (moduleName.CompareTo("svldncvstub64.dll") == 0)
                    { test64Bit = true; break; }
                }
            }

            return test64Bit;
        }
        /// <summary>
        /// Places a no-op instruction in an IL instruction path.
        /// </summary>
        public static void lineVisit() { ;}

        /// <summary>
        /// Start code coverage data collection.
        /// </summary>

        public static void startDataCollection()  
        {
            // Start and stop both use the same cached check, so a matching pair of calls always
            // reaches the same native helper.
            if (is64Bit()) dnCoverageValidator64.startDataCollection();
            else dnCoverageValidator32.startDataCollection();
        }

        /// <summary>
        /// Stop code coverage data collection.
        /// </summary>
        public static void stopDataCollection()   
        {
            if (is64Bit()) dnCoverageValidator64.stopDataCollection();
            else dnCoverageValidator32.stopDataCollection();
        }
    }
}
