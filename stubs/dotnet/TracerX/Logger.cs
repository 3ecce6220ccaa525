// Stand-in for the TracerX logging library: named loggers under one Root whose
// BinaryFileTraceLevel sets what is written; lines go to a text log beside the program.
using System;
using System.Collections.Generic;
using System.IO;

namespace TracerX
{
    /// <summary>Detail levels, least to most: a message is written when its level is at most the root's.</summary>
    public enum TraceLevel { Off, Fatal, Error, Warn, Info, Debug, Verbose }

    /// <summary>The log file's settings: its path.</summary>
    public class FileLoggingSettings
    {
        internal FileLoggingSettings(string fullPath) { FullPath = fullPath; }

        public string FullPath { get; private set; }
    }

    public class Logger
    {
        static readonly Dictionary<string, Logger> loggers = new Dictionary<string, Logger>();
        static readonly object sync = new object();

        /// <summary>The log file: the entry program's name with .log, beside it.</summary>
        static readonly string LogFile = Path.ChangeExtension(System.Reflection.Assembly.GetEntryAssembly() != null
            ? System.Reflection.Assembly.GetEntryAssembly().Location
            : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TracerX"), ".log");

        /// <summary>Where the log file is written.</summary>
        public static readonly FileLoggingSettings FileLogging = new FileLoggingSettings(LogFile);

        public static readonly Logger Root = new Logger("Root") { BinaryFileTraceLevel = TraceLevel.Info };

        readonly string name;

        Logger(string name) { this.name = name; }

        /// <summary>Level of the messages written to the log file.</summary>
        public TraceLevel BinaryFileTraceLevel { get; set; }

        public static Logger GetLogger(string name)
        {
            lock (sync)
            {
                Logger l;
                if (!loggers.TryGetValue(name, out l)) loggers[name] = l = new Logger(name);
                return l;
            }
        }

        public void Info(params object[] msg) { Write(TraceLevel.Info, msg); }

        public void Warn(params object[] msg) { Write(TraceLevel.Warn, msg); }

        void Write(TraceLevel level, object[] msg)
        {
            if (level > Root.BinaryFileTraceLevel) return;
            string line = string.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1,-7} {2}: {3}{4}", DateTime.Now, level, name,
                string.Concat(msg), Environment.NewLine);
            try { lock (sync) File.AppendAllText(LogFile, line); }
            catch (IOException) { }
            catch (UnauthorizedAccessException) { }
        }
    }
}
