namespace WelnoVex.General.Messaging
{
    /// <summary>
    /// A plain message: nothing outside the code is needed to interpret it. NewMessage makes one;
    /// the MessageService it is handed to processes and keeps it.
    /// </summary>
    public class Message : IMessage
    {
        public static Message NewMessage(MessageArgs properties)
        {
            return new Message { Properties = properties };
        }

        public void Process()
        {
        }

        public MessageArgs Properties { get; set; }
    }
}
