namespace WelnoVex.General.Progress
{
    /// <summary>
    /// Hands progress reports from a long operation to whoever listens, and keeps the last one.
    /// </summary>
    public static class ProgressController
    {
        public static event OperationProgressDelegate ProgressEvent;

        public static IProgressMessage LastMessage { get; private set; }

        public static void Report(ProgressStatus status, int value)
        {
            var message = new ProgressMessage(status, value);
            LastMessage = message;
            OperationProgressDelegate handlers = ProgressEvent;
            if (handlers != null) handlers(message);
        }

        /// <summary>Removes every subscriber.</summary>
        public static void ClearEventSubscribers()
        {
            ProgressEvent = null;
        }
    }
}
