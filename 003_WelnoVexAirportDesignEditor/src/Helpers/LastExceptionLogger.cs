namespace WelnoVex.AirportDesignEditor.Helpers
{
    using System;
    using System.IO;

    using WelnoVex.Flightsim.Helpers;
    
    /// <summary>
    /// records details of the last exception in a file
    /// </summary>
    public static class LastExceptionLogger
    {
        #region Private Constants ...
        /// <summary>
        /// the log file
        /// </summary>
        private static string lastEventFilePath = Path.Combine(FSEnvironment.VersionFolder, "lastRecordedException.dat");
        #endregion

        /// <summary>
        /// clear the file
        /// </summary>
        public static void Clear()
        {
            // The file is deleted first because AddData only appends, so the new header would
            // otherwise follow old content.
            if (File.Exists(LastExceptionLogger.lastEventFilePath))
            {
                File.Delete(LastExceptionLogger.lastEventFilePath);
            }

            // This writes a header of a timestamp, a blank line, the title and target version, and
            // a blank line.
            LastExceptionLogger.AddData(DateTime.Now.ToString());
            LastExceptionLogger.AddData(string.Empty);
            LastExceptionLogger.AddData("Version " + FSEnvironment.Title + " " + FSEnvironment.TargetVersion.ToString());
            LastExceptionLogger.AddData(string.Empty);
        }

        /// <summary>
        /// add other data to the file
        /// </summary>
        /// <param name="message">the message to add</param>
        public static void AddData(string message)
        {
            // The file is opened in append mode and closed on every call, so each message is on
            // disk once the call returns.
            using (StreamWriter sw = new StreamWriter(LastExceptionLogger.lastEventFilePath, true))
            {
                sw.WriteLine(message);
            }
        }

        /// <summary>
        /// return the log file contents
        /// </summary>
        /// <returns>The string</returns>
        public static string LoadLastEvent()
        {
            // A placeholder message is returned when there is no file, for example before the
            // first Clear.
            if (!File.Exists(LastExceptionLogger.lastEventFilePath))
            {
                return "Nothing avialable";
            }

            return File.ReadAllText(lastEventFilePath);
        }
    }
}
