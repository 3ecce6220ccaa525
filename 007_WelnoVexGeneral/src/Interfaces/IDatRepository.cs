/*
 * Keyed collection of IDatRecord items, filled and written through an IDatRepositoryPersist passed
 * in by the caller and checked through an IDatRepositoryValidator. Item changes and file
 * operations each report one MessageArgs, while validation returns a list of them.
 */
using System;
using System.Collections.Generic;

using WelnoVex.General.Messaging;
using WelnoVex.General.Repositories;

namespace WelnoVex.General.Interfaces
{
    /// <summary>
    /// The new() constraint lets implementations create T instances with new T().
    /// </summary>
    public interface IDatRepository<T> where T:IDatRecord,new()
    {
        // Public methods

        //----------------------------------------
        // Dat file load/save methods

        MessageArgs LoadFromFile(IDatRepositoryPersist<T> serializer);        
        MessageArgs SaveToFile(IDatRepositoryPersist<T> serializer);
        List<MessageArgs> Validate(IDatRepositoryValidator<T> validator);
        /// <summary>
        /// This overload takes no validator, so which checks run is left to the implementation.
        /// </summary>
        List<MessageArgs> Validate();

        //----------------------------------------
        // Access methods
        
        T GetByKey(String key);
        MessageArgs Add(T newItem);
        MessageArgs Delete(String keyToDelete);
        MessageArgs Replace(T replacementItem);

        /// <summary>
        /// Takes the concrete DatRepository type rather than this interface.
        /// </summary>
        MessageArgs Import(DatRepository<T> repositoryToImport);

        //--------------------------------------------
        // Properties

        List<T> ItemList { get; }
        Dictionary<String, T> ItemDictionary { get; }

        String FileName { get; }

        Boolean ReadOnly { get; set; }
    }
}
