/*
 * Handles one IMessage and returns a Boolean result.
 */
using System;

namespace WelnoVex.General.Messaging
{
    public interface IMessageProcessor
    {
        Boolean ProcessMessage(IMessage message);
    }
}
