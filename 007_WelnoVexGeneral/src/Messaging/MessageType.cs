/*
 * Outcome categories a message can carry, from success to aborted.
 */
using WelnoVex.General;

namespace WelnoVex.General.Messaging
{
    public enum MessageType { Success, Failed, Warn, Info, NotSet, Aborted };
}
