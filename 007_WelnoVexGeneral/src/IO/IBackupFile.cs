/*
 * Contract that backs up a source path to a destination and returns the outcome as MessageArgs.
 */
using WelnoVex.General.Messaging;

namespace WelnoVex.General.IO
{
    public interface IBackupFile
    {
        MessageArgs FileBackup(string source, string dest);
    }

}
