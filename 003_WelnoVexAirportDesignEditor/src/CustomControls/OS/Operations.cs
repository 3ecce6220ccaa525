using System;
using System.Runtime.InteropServices;

namespace CustomControls.OS
{
  /// <summary>
  /// Needs a long base type because WS_POPUP (0x80000000) does not fit in a signed int.
  /// </summary>
  public enum WindowStyles : long
  {
    WS_OVERLAPPED = 0x00000000,
    WS_POPUP = 0x80000000,
    WS_CHILD = 0x40000000,
    WS_MINIMIZE = 0x20000000,
    WS_VISIBLE = 0x10000000,
    WS_DISABLED = 0x08000000,
    WS_CLIPSIBLINGS = 0x04000000,
    WS_CLIPCHILDREN = 0x02000000,
    WS_MAXIMIZE = 0x01000000,
    /// <summary>
    /// WS_CAPTION is WS_BORDER combined with WS_DLGFRAME (0x00800000 | 0x00400000).
    /// </summary>
    WS_CAPTION = 0x00C00000,
    WS_BORDER = 0x00800000,
    WS_DLGFRAME = 0x00400000,
    WS_VSCROLL = 0x00200000,
    WS_HSCROLL = 0x00100000,
    WS_SYSMENU = 0x00080000,
    WS_THICKFRAME = 0x00040000,
    WS_GROUP = 0x00020000,
    WS_TABSTOP = 0x00010000,

    /// <summary>
    /// These share their bits with WS_GROUP and WS_TABSTOP, so converting such a value to a name
    /// may give either one.
    /// </summary>
    WS_MINIMIZEBOX = 0x00020000,
    WS_MAXIMIZEBOX = 0x00010000,

    /// <summary>
    /// Aliases: WS_TILED is WS_OVERLAPPED, WS_ICONIC is WS_MINIMIZE and WS_SIZEBOX is
    /// WS_THICKFRAME.
    /// </summary>
    WS_TILED = 0x00000000,
    WS_ICONIC = 0x20000000,
    WS_SIZEBOX = 0x00040000,

    WS_POPUPWINDOW = WS_POPUP | WS_BORDER | WS_SYSMENU,
    WS_OVERLAPPEDWINDOW = WS_OVERLAPPED | WS_CAPTION | WS_SYSMENU | WS_THICKFRAME | WS_MINIMIZEBOX | WS_MAXIMIZEBOX,
    WS_TILEDWINDOW = WS_OVERLAPPED | WS_CAPTION | WS_SYSMENU | WS_THICKFRAME | WS_MINIMIZEBOX | WS_MAXIMIZEBOX,
    WS_CHILDWINDOW = WS_CHILD,
  }

  /// <summary>
  /// Handle values for SetWindowPos; the negative ones must be cast to IntPtr rather than used as
  /// real handles.
  /// </summary>
  public enum ZOrderPos
  {
    HWND_TOP = 0,
    HWND_BOTTOM = 1,
    HWND_TOPMOST = -1,
    HWND_NOTOPMOST = -2,
  }

  /// <summary>
  /// Used by WM_NCCALCSIZE
  /// Refer to Windows API documentation.
  /// </summary>
  public struct NCCALCSIZE_PARAMS
  {
    /// <summary>
    /// Can't use an array here since it is not blittable
    /// </summary>
    public RECT rgrc1;
    /// <summary>
    /// Can't use an array here since it is not blittable
    /// </summary>
    public RECT rgrc2;
    /// <summary>
    /// Can't use an array here since it is not blittable
    /// </summary>
    public RECT rgrc3;
    public IntPtr lppos;
  }


  public struct NMHDR
  {
    public IntPtr hwndFrom;
    /// <summary>
    /// A pointer-sized id, so it is IntPtr and not uint.
    /// </summary>
    public IntPtr idFrom;
    public uint code;
  }

  [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
  public struct OFNOTIFY
  {
    public NMHDR hdr;
    public IntPtr OPENFILENAME;
    public IntPtr fileNameShareViolation;
  }

}
