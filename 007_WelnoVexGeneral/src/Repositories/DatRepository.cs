/*
 * Keeps one file's records twice: a list in file order, used for saving and validation, and a
 * dictionary by Key for lookups; each change updates both so they hold the same records. Loading
 * and saving go through the persister passed in, and every operation reports Success or Failed in
 * a MessageArgs rather than throwing; while ReadOnly is set, saving and all changes are refused.
 */
using System;
using System.Collections.Generic;
using SystemWrapper.IO;

using WelnoVex.General.Interfaces;
using WelnoVex.General.Messaging;

namespace WelnoVex.General.Repositories
{
    /// <summary>
    /// Records of one dat file, kept in order and by key. Loading and saving are handed to a
    /// persister, validation to a validator; the outcome of each change comes back as a message.
    /// </summary>
    public class DatRepository<T> : IDatRepository<T> where T : IDatRecord, new()
    {
        /// <summary>
        /// Handed to the persister on saving; loading leaves reading to the persister itself.
        /// </summary>
        protected IFileWrap fileManager;
        /// <summary>
        /// Used only by the parameterless Validate, which reports nothing while it is null.
        /// </summary>
        protected IDatRepositoryValidator<T> validator;

        private List<T> itemList;
        private Dictionary<String, T> itemDictionary;
        private String fileName = String.Empty;

        public DatRepository()
        {
            fileManager = new FileWrap();
            InitializeRepository();
        }

        /// <summary>Starts the repository empty.</summary>
        protected void InitializeRepository()
        {
            itemList = new List<T>();
            itemDictionary = new Dictionary<String, T>();
        }

        /// <summary>
        /// The old contents are cleared only after the persister returns, so if LoadRepository
        /// throws, the earlier records and file name stay. ReadOnly does not block loading. A
        /// repeated key keeps both records in the list but only the later one in the dictionary:
        /// keys A, B, A give 3 list entries and 2 dictionary entries, and the message reports 3.
        /// </summary>
        public MessageArgs LoadFromFile(IDatRepositoryPersist<T> serializer)
        {
            try
            {
                List<T> loaded = serializer.LoadRepository();
                InitializeRepository();
                fileName = serializer.FileName;
                foreach (T item in loaded)
                {
                    itemList.Add(item);
                    itemDictionary[item.Key] = item;
                }
                return new MessageArgs(MessageType.Success, String.Format("{0} records loaded from {1}", itemList.Count, fileName));
            }
            catch (Exception ex)
            {
                return new MessageArgs(MessageType.Failed, ex.Message);
            }
        }

        public MessageArgs SaveToFile(IDatRepositoryPersist<T> serializer)
        {
            if (ReadOnly)
                return new MessageArgs(MessageType.Failed, "The repository is read only");
            try
            {
                // The file name is taken only once the write returns, so a failed save keeps the
                // previous one.
                serializer.SaveRepository(fileManager, serializer.FileName, itemList);
                fileName = serializer.FileName;
                return new MessageArgs(MessageType.Success, String.Format("{0} records saved to {1}", itemList.Count, fileName));
            }
            catch (Exception ex)
            {
                return new MessageArgs(MessageType.Failed, ex.Message);
            }
        }

        public List<MessageArgs> Validate(IDatRepositoryValidator<T> repositoryValidator)
        {
            return repositoryValidator.Validate(itemList);
        }

        public List<MessageArgs> Validate()
        {
            return validator == null ? new List<MessageArgs>() : validator.Validate(itemList);
        }

        public T GetByKey(String key)
        {
            T item;
            // A null or unknown key gives default(T) instead of throwing.
            return key != null && itemDictionary.TryGetValue(key, out item) ? item : default(T);
        }

        public MessageArgs Add(T newItem)
        {
            if (ReadOnly)
                return new MessageArgs(MessageType.Failed, "The repository is read only");
            // Refused before either collection changes, so a failed add leaves both as they were.
            if (itemDictionary.ContainsKey(newItem.Key))
                return new MessageArgs(MessageType.Failed, String.Format("{0} is already in the repository", newItem.Key));
            itemList.Add(newItem);
            itemDictionary.Add(newItem.Key, newItem);
            return new MessageArgs(MessageType.Success, String.Format("{0} added", newItem.Key));
        }

        public MessageArgs Delete(String keyToDelete)
        {
            if (ReadOnly)
                return new MessageArgs(MessageType.Failed, "The repository is read only");
            T item;
            if (keyToDelete == null || !itemDictionary.TryGetValue(keyToDelete, out item))
                return new MessageArgs(MessageType.Failed, String.Format("{0} is not in the repository", keyToDelete));
            // The list drops the first record equal, by T's equality, to the one the dictionary
            // held.
            itemList.Remove(item);
            itemDictionary.Remove(keyToDelete);
            return new MessageArgs(MessageType.Success, String.Format("{0} deleted", keyToDelete));
        }

        public MessageArgs Replace(T replacementItem)
        {
            if (ReadOnly)
                return new MessageArgs(MessageType.Failed, "The repository is read only");
            T existing;
            if (!itemDictionary.TryGetValue(replacementItem.Key, out existing))
                return new MessageArgs(MessageType.Failed, String.Format("{0} is not in the repository", replacementItem.Key));
            // The replacement takes the old record's place in the list, so the saved order is
            // unchanged.
            itemList[itemList.IndexOf(existing)] = replacementItem;
            itemDictionary[replacementItem.Key] = replacementItem;
            return new MessageArgs(MessageType.Success, String.Format("{0} replaced", replacementItem.Key));
        }

        /// <summary>
        /// Adds the records of another repository whose keys this one lacks; records already here
        /// are kept as they are.
        /// </summary>
        public MessageArgs Import(DatRepository<T> repositoryToImport)
        {
            if (ReadOnly)
                return new MessageArgs(MessageType.Failed, "The repository is read only");
            int added = 0;
            foreach (T item in repositoryToImport.ItemList)
            {
                // Checked as each record is added, so a key already here, or repeated in the
                // import, keeps its first record; importing A, C, C into A, B adds one C and
                // reports 1.
                if (itemDictionary.ContainsKey(item.Key)) continue;
                itemList.Add(item);
                itemDictionary.Add(item.Key, item);
                added++;
            }
            return new MessageArgs(MessageType.Success, String.Format("{0} records imported", added));
        }

        /// <summary>
        /// Both collections are handed out as they are, so edits through them skip the ReadOnly
        /// check and change only one of the pair.
        /// </summary>
        public List<T> ItemList { get { return itemList; } }

        public Dictionary<String, T> ItemDictionary { get { return itemDictionary; } }

        public String FileName { get { return fileName; } }

        public Boolean ReadOnly { get; set; }
    }
}
