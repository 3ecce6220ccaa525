/*
 * Keyed repository of IDatRecord items that, unlike IDatRepository, loads, saves and backs up its
 * file without a persistence object being passed in. Validation takes no validator, and the
 * outcome can also be read through RepositoryIsValid.
 */
using System;
using System.Collections.Generic;
using SystemWrapper.IO;

using WelnoVex.General.Messaging;

namespace WelnoVex.General.Interfaces
{
    //-----------------------------------------------------
    // Generic dat file repository interface
    public interface IDatRepositoryDNU<T> where T:IDatRecord
    {
        MessageArgs LoadFromFile();
        MessageArgs SaveToFile();

        /// <summary>
        /// Save a snapshot of the data for backup/recover purposes
        /// </summary>
        MessageArgs BackupFile();

        T GetByKey(String key);

        MessageArgs Add(T newItem);

        MessageArgs Delete(String key);

        MessageArgs Replace(T newItem);

        /// <summary>
        /// Import accepts any implementation of this interface, not one concrete repository type.
        /// </summary>
        MessageArgs Import(IDatRepositoryDNU<T> repositoryToImport);

        List<MessageArgs> ValidateRespository();

        //-------------------------------------
        // Properties
        //-------------------------------------
        String Filename { get; }
        List<T> ItemList { get; }

        Dictionary<String, T> ItemDictionary { get; }

        Boolean ReadOnly { get; set; }

        Boolean RepositoryIsValid { get; }
    }
}
