/*
 * Reads and writes a dat file as one record per line: loading trims each line, skips blank and
 * comment lines, and has a fresh T parse the rest, while saving writes each record's own
 * serialized string in list order. BackUp copies the file named by FileName to the same name with
 * .bak added.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SystemWrapper.IO;

using WelnoVex.General.Interfaces;
using WelnoVex.General.Messaging;
using WelnoVex.General.Repositories;

namespace WelnoVex.General.Serializers
{
    /// <summary>
    /// Keeps a dat file of one record a line, each line in the record's own separated-value text.
    /// Blank lines and lines starting with ';' or '#' are skipped on loading.
    /// </summary>
    public class PersistSeparatedValueDatRepository<T> : IDatRepositoryPersist<T> where T : IDatRecord, new()
    {
        /// <summary>
        /// Used for loading and BackUp; SaveRepository writes through the wrapper it is handed
        /// instead.
        /// </summary>
        private readonly IFileWrap fileManager;

        public PersistSeparatedValueDatRepository()
            : this(new FileWrap())
        {
        }

        public PersistSeparatedValueDatRepository(IFileWrap pFileManager)
        {
            fileManager = pFileManager;
        }

        public String FileName { get; set; }

        public List<T> LoadRepository()
        {
            var records = new List<T>();
            foreach (String line in fileManager.ReadAllLines(FileName))
            {
                // Trimmed first, so indented comments and whitespace-only lines are skipped too,
                // and each record parses its text without surrounding spaces.
                String text = line.Trim();
                if (text.Length == 0 || text.StartsWith(";") || text.StartsWith("#")) continue;
                var record = new T();
                record.DeSerializeString(text);
                records.Add(record);
            }
            return records;
        }

        public void SaveRepository(IFileWrap pFileManager, String fileName, List<T> repository)
        {
            // Writes the whole file in one call, replacing what was there; an empty list leaves an
            // empty file.
            pFileManager.WriteAllLines(fileName, repository.Select(r => r.SerializeString()).ToArray());
        }

        /// <summary>Copies the file to the same name with .bak added.</summary>
        public MessageArgs BackUp()
        {
            try
            {
                // A missing file is a warning, not a failure; the copy passes true so an older
                // .bak is overwritten.
                if (!fileManager.Exists(FileName))
                    return new MessageArgs(MessageType.Warn, FileName + " does not exist");
                fileManager.Copy(FileName, FileName + ".bak", true);
                return new MessageArgs(MessageType.Success, FileName + " backed up");
            }
            catch (Exception ex)
            {
                return new MessageArgs(MessageType.Failed, ex.Message);
            }
        }
    }
}
