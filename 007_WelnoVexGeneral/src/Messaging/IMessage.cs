namespace WelnoVex.General.Messaging
{
    /// <summary>
    /// Messages of this type require process: interaction with the environment requiring
    /// processing that is external to the code, but necessary to properly interpret
    /// the message should be made in the Process() message.
    /// </summary>
    public interface IMessage
    {
        /// <summary>
        /// Performs the external processing the message needs before it can be interpreted.
        /// </summary>
        void Process();    
    
        MessageArgs Properties {get; set; }
    }
}
