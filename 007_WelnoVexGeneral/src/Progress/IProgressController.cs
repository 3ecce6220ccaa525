/*
 * Raises progress events and keeps the most recent progress message.
 */
using System;

namespace WelnoVex.General.Progress
{
    public interface IProgressController
    {
        event OperationProgressDelegate ProgressEvent;

        IProgressMessage LastMessage { get; }
    }
}
