/*
 * Runs each incoming message's Process at once, then queues it so the history keeps arrival order
 * until Clear; GotFailedMessage scans that history for any Failed status and never counts a
 * message without properties.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace WelnoVex.General.Messaging
{
    /// <summary>
    /// Processes each message it is handed and keeps them in order.
    /// </summary>
    public class MessageService : IMessageService
    {
        private readonly Queue<IMessage> messages = new Queue<IMessage>();

        public void Clear()
        {
            messages.Clear();
        }

        public void ProcessMessage(IMessage message)
        {
            message.Process();
            // Enqueued only after Process returns, so a message whose Process throws is never
            // kept.
            messages.Enqueue(message);
        }

        public List<IMessage> GetMessages()
        {
            return messages.ToList();
        }

        public Queue<IMessage> Messages { get { return messages; } }

        public Boolean GotFailedMessage()
        {
            return messages.Any(m => m.Properties != null && m.Properties.Status == MessageType.Failed);
        }
    }
}
