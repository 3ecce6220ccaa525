/*
 * Reads and writes typed values stored by section and entry, with PathToSettingsFile naming the
 * backing file.
 */
using System;

namespace WelnoVex.General.Interfaces
{
    public interface ISettings
    {
        /// <summary>
        /// The type of defaultValue selects the overload and so the return type: passing 0 picks
        /// Int32, while 0.0 picks Double.
        /// </summary>
        Boolean GetValue(String section, String entry, Boolean defaultValue);
        Int32 GetValue(String section, String entry, Int32 defaultValue);
        Double GetValue(String section, String entry, Double defaultValue);
        String GetValue(String section, String entry, String defaultValue);

        void SetValue(String section, String entry, Boolean defaultValue);
        void SetValue(String section, String entry, Int32 defaultValue);
        void SetValue(String section, String entry, Double defaultValue);
        void SetValue(String section, String entry, String defaultValue);

        String PathToSettingsFile { get; }
    }
}
