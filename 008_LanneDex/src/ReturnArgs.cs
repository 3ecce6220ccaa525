namespace LanneDex
{
    /// <summary>
    /// Represents a return message from a plugin to the main host program
    /// </summary>
    public class ReturnArgs
    {
        /// <summary>
        /// Tells the host which outcome applies, from add or modify to an error.
        /// </summary>
        public Result ReturnCode { get; set; }

        /// <summary>
        /// Message that goes with ReturnCode.
        /// </summary>
        public string ReturnDescription { get; set; }
    }
}
