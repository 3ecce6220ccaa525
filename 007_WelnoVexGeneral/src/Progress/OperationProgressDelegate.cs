/*
 * Progress callback signature taking the concrete ProgressMessage, plus the Start, Update and End
 * stages.
 */
using System;

namespace WelnoVex.General.Progress
{
    public delegate void OperationProgressDelegate(ProgressMessage message);

    public enum ProgressStatus { Start, Update, End };
}
