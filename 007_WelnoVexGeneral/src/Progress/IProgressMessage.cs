/*
 * Read-only progress report: a status stage plus an integer value.
 */
using System;

namespace WelnoVex.General.Progress
{
    public interface IProgressMessage
    {
        ProgressStatus Status { get; }

        int Value { get; }
    }
}
