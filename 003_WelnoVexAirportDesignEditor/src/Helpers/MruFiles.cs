using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>
    /// The most recently used project files, newest first, kept in a text file and shown as the
    /// items of a menu; clicking one hands its path to the open handler.
    /// </summary>
    public class MruFiles
    {
        private const int MaximumFiles = 8;
        private readonly string listPath;
        private readonly ToolStripMenuItem parentMenuItem;
        private readonly Action<string> open;
        private readonly List<string> files;

        public MruFiles(string listPath, ToolStripMenuItem parentMenuItem, Action<string> open)
        {
            this.listPath = listPath;
            this.parentMenuItem = parentMenuItem;
            this.open = open;
            files = File.Exists(listPath)
                ? File.ReadAllLines(listPath).Where(l => l.Trim().Length > 0).Take(MaximumFiles).ToList()
                : new List<string>();
            Refresh();
        }

        public IList<string> Files { get { return files.AsReadOnly(); } }

        /// <summary>Puts the file first, dropping an older entry for it and the oldest past the limit.</summary>
        public void Add(string fileName)
        {
            files.RemoveAll(f => string.Equals(f, fileName, StringComparison.OrdinalIgnoreCase));
            files.Insert(0, fileName);
            if (files.Count > MaximumFiles) files.RemoveRange(MaximumFiles, files.Count - MaximumFiles);
            File.WriteAllLines(listPath, files.ToArray());
            Refresh();
        }

        private void Refresh()
        {
            parentMenuItem.DropDownItems.Clear();
            for (int i = 0; i < files.Count; i++)
            {
                string file = files[i];
                parentMenuItem.DropDownItems.Add(new ToolStripMenuItem(string.Format("&{0} {1}", i + 1, file), null, (s, e) => open(file)));
            }
            parentMenuItem.Enabled = files.Count > 0;
        }
    }
}
