using System;

namespace WelnoVex.General.Messaging
{
    /// <summary>
    /// The outcome of an operation, handed back in place of an exception: its status and the text
    /// that explains it.
    /// </summary>
    public class MessageArgs : EventArgs
    {
        public MessageArgs()
        {
            Status = MessageType.NotSet;
            Message = string.Empty;
        }

        public MessageArgs(MessageType status, String message)
        {
            Status = status;
            Message = message;
        }

        public MessageType Status { get; set; }

        public String Message { get; set; }

        public override string ToString()
        {
            return Status + ": " + Message;
        }
    }
}
