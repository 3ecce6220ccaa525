using System.Collections.Generic;

namespace WelnoVex.General.Messaging
{
    /// <summary>
    /// A plain message: nothing outside the code is needed to interpret it.
    /// NewMessage records it with the shared log of messages raised by the program.
    /// </summary>
    public class Message : IMessage
    {
        private static readonly MessageService raised = new MessageService();

        public static Message NewMessage(MessageArgs properties)
        {
            var message = new Message { Properties = properties };
            raised.ProcessMessage(message);
            return message;
        }


        public void Process()
        {
        }

        public MessageArgs Properties { get; set; }
    }
}
