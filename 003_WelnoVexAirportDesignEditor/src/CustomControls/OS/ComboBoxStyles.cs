/*
 * Win32 combo box style bits, backed by long so they can be OR-ed into a window style value.
 */
using System.Windows.Forms;

namespace CustomControls.OS
{
    public enum ComboBoxStyles :long
    {
        #region ComboBoxStyles
        /// <summary>
        /// The low two bits form one field rather than independent flags: CBS_DROPDOWNLIST (3)
        /// equals CBS_SIMPLE | CBS_DROPDOWN.
        /// </summary>
        CBS_SIMPLE = 0x00000001L,
        CBS_DROPDOWN = 0x00000002L,
        CBS_DROPDOWNLIST = 0x00000003L,
        CBS_OWNERDRAWFIXED = 0x00000010L,
        CBS_OWNERDRAWVARIABLE = 0x00000020L,
        CBS_AUTOHSCROLL = 0x00000040L,
        CBS_OEMCONVERT = 0x00000080L,
        CBS_SORT = 0x00000100L,
        CBS_HASSTRINGS = 0x00000200L,
        CBS_NOINTEGRALHEIGHT = 0x00000400L,
        CBS_DISABLENOSCROLL = 0x00000800L,
        CBS_UPPERCASE = 0x00002000L,
        CBS_LOWERCASE = 0x00004000L
        #endregion
    }
}
