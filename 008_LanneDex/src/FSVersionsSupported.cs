namespace LanneDex
{
    /// <summary>
    /// Enumerations of the versions of FS Scenery files a plugin supports
    /// </summary>
    public enum FSVersionsSupported
    {
        /// <summary>
        /// Both covers FS9 and FSX; None means no scenery version.
        /// </summary>
        FS9, FSX, Both, None
    }
}
