/*
 * Lets an object expose and accept an IMemento holding its state.
 */
namespace WelnoVex.General
{
    public interface ISupportMemento
    {
        IMemento Memento { get; set; }
    }
}
