// Stand-in for the AMS.Profile library's Ini class: a small INI file reader and writer with the
// constructors and GetValue/SetValue overloads that the project's files call. Written from its
// callers; each call reads or rewrites the file, so two instances on one file stay in step.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace AMS.Profile
{
    public class Ini
    {
        /// <summary>The settings file beside the running program, named after it.</summary>
        public Ini()
            : this(Path.ChangeExtension(System.Reflection.Assembly.GetEntryAssembly() != null
                ? System.Reflection.Assembly.GetEntryAssembly().Location
                : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings"), ".ini"))
        {
        }

        public Ini(string fileName)
        {
            Name = fileName;
        }

        /// <summary>Path of the INI file.</summary>
        public string Name { get; set; }

        public object GetValue(string section, string entry)
        {
            string value;
            return TryRead(section, entry, out value) ? value : null;
        }

        public string GetValue(string section, string entry, string defaultValue)
        {
            string value;
            return TryRead(section, entry, out value) ? value : defaultValue;
        }

        public int GetValue(string section, string entry, int defaultValue)
        {
            string value;
            int result;
            if (TryRead(section, entry, out value) && int.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, out result))
                return result;
            return defaultValue;
        }

        public double GetValue(string section, string entry, double defaultValue)
        {
            string value;
            double result;
            if (TryRead(section, entry, out value) && double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out result))
                return result;
            return defaultValue;
        }

        public bool GetValue(string section, string entry, bool defaultValue)
        {
            string value;
            if (!TryRead(section, entry, out value))
                return defaultValue;
            bool result;
            if (bool.TryParse(value, out result))
                return result;
            int number;
            if (int.TryParse(value, out number))
                return number != 0;
            return defaultValue;
        }

        /// <summary>Writes the value's invariant text; null removes the entry.</summary>
        public void SetValue(string section, string entry, object value)
        {
            // Unlike the library's Ini, which raises its Changing and Changed events around each
            // write, this stub raises no event.
            if (section == null) throw new ArgumentNullException("section");
            if (entry == null) throw new ArgumentNullException("entry");
            List<string> lines = ReadLines();
            string text = value == null ? null : Convert.ToString(value, CultureInfo.InvariantCulture);
            int sectionLine = FindSection(lines, section);
            if (sectionLine < 0)
            {
                if (text == null) return;
                if (lines.Count > 0 && lines[lines.Count - 1].Trim().Length > 0) lines.Add(string.Empty);
                lines.Add("[" + section + "]");
                lines.Add(entry + "=" + text);
            }
            else
            {
                int end = SectionEnd(lines, sectionLine);
                int entryLine = FindEntry(lines, sectionLine, end, entry);
                if (entryLine >= 0)
                {
                    if (text == null) lines.RemoveAt(entryLine);
                    else lines[entryLine] = entry + "=" + text;
                }
                else if (text != null)
                {
                    int insertAt = end;
                    while (insertAt > sectionLine + 1 && lines[insertAt - 1].Trim().Length == 0) insertAt--;
                    lines.Insert(insertAt, entry + "=" + text);
                }
            }
            string folder = Path.GetDirectoryName(Path.GetFullPath(Name));
            if (!Directory.Exists(folder)) Directory.CreateDirectory(folder);
            File.WriteAllLines(Name, lines.ToArray(), Encoding.Default);
        }

        private bool TryRead(string section, string entry, out string value)
        {
            value = null;
            List<string> lines = ReadLines();
            int sectionLine = FindSection(lines, section);
            if (sectionLine < 0) return false;
            int entryLine = FindEntry(lines, sectionLine, SectionEnd(lines, sectionLine), entry);
            if (entryLine < 0) return false;
            string line = lines[entryLine];
            value = line.Substring(line.IndexOf('=') + 1).Trim();
            return true;
        }

        private List<string> ReadLines()
        {
            return File.Exists(Name) ? new List<string>(File.ReadAllLines(Name, Encoding.Default)) : new List<string>();
        }

        private static int FindSection(List<string> lines, string section)
        {
            for (int i = 0; i < lines.Count; i++)
            {
                string line = lines[i].Trim();
                if (line.StartsWith("[") && line.EndsWith("]") &&
                    string.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase))
                    return i;
            }
            return -1;
        }

        private static int SectionEnd(List<string> lines, int sectionLine)
        {
            int i = sectionLine + 1;
            while (i < lines.Count && !lines[i].TrimStart().StartsWith("[")) i++;
            return i;
        }

        private static int FindEntry(List<string> lines, int sectionLine, int end, string entry)
        {
            for (int i = sectionLine + 1; i < end; i++)
            {
                string line = lines[i];
                int equals = line.IndexOf('=');
                if (equals > 0 && !line.TrimStart().StartsWith(";") &&
                    string.Equals(line.Substring(0, equals).Trim(), entry, StringComparison.OrdinalIgnoreCase))
                    return i;
            }
            return -1;
        }
    }
}
