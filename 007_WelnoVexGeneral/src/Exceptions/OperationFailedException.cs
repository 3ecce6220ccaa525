using System;

namespace WelnoVex.General.Exceptions
{
    /// <summary>
    /// An operation that could not be completed, with the category that tells it apart.
    /// </summary>
    public class OperationFailedException : Exception
    {
        public OperationFailedException(OperationFailedExceptionType type, String message)
            : base(message)
        {
            Type = type;
        }

        public OperationFailedExceptionType Type { get; private set; }
    }
}
