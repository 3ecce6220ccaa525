/*
 * Bit flags for a Win32 child-window-from-point lookup; OR them together, and CWP_ALL (zero) skips
 * nothing.
 */
namespace CustomControls.OS
{
    public enum ChildFromPointFlags
    {
        CWP_ALL = 0x0000,
        CWP_SKIPINVISIBLE = 0x0001,
        CWP_SKIPDISABLED = 0x0002,
        CWP_SKIPTRANSPARENT = 0x0004
    }
}
