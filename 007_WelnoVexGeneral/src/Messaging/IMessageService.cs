/*
 * Collects IMessage items in a queue, exposes them as a list, and reports whether any failed.
 */
using System;
using System.Collections.Generic;

namespace WelnoVex.General.Messaging
{
    public interface IMessageService
    {
        void Clear();
        void ProcessMessage(IMessage message);
        List<IMessage> GetMessages();
        Queue<IMessage> Messages { get; }

        Boolean GotFailedMessage();
    }
}
