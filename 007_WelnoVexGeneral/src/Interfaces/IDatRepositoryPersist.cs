using System;
using System.Collections.Generic;
using SystemWrapper.IO;

using WelnoVex.General.Messaging;

namespace WelnoVex.General.Interfaces
{
    /// <summary>
    /// Separates storage from the repository; the new() constraint lets loaders create empty
    /// records before filling them.
    /// </summary>
    public interface IDatRepositoryPersist<T> where T:IDatRecord, new()
    {
         List<T> LoadRepository();
         /// <summary>
         /// Takes the file wrapper so file access can be substituted.
         /// </summary>
         void SaveRepository(IFileWrap fileManager, String fileName, List<T> repository);
         
        /// <summary>
        /// Save a snapshot of the data for backup/recover purposes
        /// </summary>
         MessageArgs BackUp();

        /// <summary>
        /// Settable so the same persister can target different files.
        /// </summary>
        String FileName { get; set; }

    }
}
