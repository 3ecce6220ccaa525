/*
 * Names the kinds of failed operation an exception can report.
 */
namespace WelnoVex.General.Exceptions
{
    public enum OperationFailedExceptionType
    {
        TaxipointIndexError, AirlineNameNotFound, BackgroundImageResampleError, CodecNotFound
    }
}
