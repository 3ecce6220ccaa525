using System;
using System.Collections.Generic;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>How much detail a method trace carries; a trace is written when its level is at
    /// most the level that G.LogLevel names (DEBUG: Method, FULL_: Diagnostic).</summary>
    public enum LogLevel { None, Method, Diagnostic }

    /// <summary>
    /// The editor's trace of methods, information and exceptions, written to G.SYRITIALogger.
    /// PushMethod and PopMethod keep the stack of methods entered, which each line names.
    /// </summary>
    public static class SDELog
    {
        private static readonly Stack<string> methods = new Stack<string>();

        private static LogLevel CurrentLevel
        {
            get { return G.LogLevel == "FULL_" ? LogLevel.Diagnostic : G.LogLevel == "DEBUG" ? LogLevel.Method : LogLevel.None; }
        }

        public static void LogMethod(string className, string methodName, LogLevel level)
        {
            if (level != LogLevel.None && level <= CurrentLevel)
                G.SYRITIALogger.Info(className + "." + methodName);
        }

        public static void LogMethod(string className, string methodName)
        {
            LogMethod(className, methodName, LogLevel.Method);
        }

        public static void PushMethod(string className, string methodName)
        {
            methods.Push(className + "." + methodName);
        }

        public static void PopMethod()
        {
            if (methods.Count > 0) methods.Pop();
        }

        public static void LogInfo(string message)
        {
            G.SYRITIALogger.Info(Current + message);
        }

        public static void LogException(string className, string methodName, Exception ex)
        {
            G.SYRITIALogger.Warn(className + "." + methodName + ": " + ex);
        }

        private static string Current
        {
            get { return methods.Count > 0 ? methods.Peek() + ": " : string.Empty; }
        }
    }

    public delegate void IssueHandlerCanRunChangedDelegate(bool canRun);

    public delegate void ProgressEventHandler(int progress);
}
