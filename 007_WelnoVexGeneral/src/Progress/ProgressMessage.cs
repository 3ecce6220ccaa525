namespace WelnoVex.General.Progress
{
    /// <summary>
    /// One progress report: the phase of the operation and its value (the total at Start, the
    /// count so far after that).
    /// </summary>
    public class ProgressMessage : IProgressMessage
    {
        public ProgressMessage(ProgressStatus status, int value)
        {
            Status = status;
            Value = value;
        }

        public ProgressStatus Status { get; private set; }

        public int Value { get; private set; }
    }
}
