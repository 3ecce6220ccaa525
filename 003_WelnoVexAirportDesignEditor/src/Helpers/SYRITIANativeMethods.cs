using System;
using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>
    /// The keyboard calls U makes, answered from Windows Forms' own view of the keyboard so they
    /// work where user32 doesn't exist.
    /// </summary>
    internal static class SYRITIANativeMethods
    {
        /// <summary>The toggle state (low bit) of Caps, Num or Scroll Lock, or the pressed state (high bit) of a modifier key.</summary>
        public static short GetKeyState(int virtualKey)
        {
            var key = (Keys)virtualKey;
            if (key == Keys.CapsLock || key == Keys.NumLock || key == Keys.Scroll)
                return (short)(Control.IsKeyLocked(key) ? 1 : 0);
            Keys modifier = key == Keys.ShiftKey ? Keys.Shift : key == Keys.ControlKey ? Keys.Control : key == Keys.Menu ? Keys.Alt : Keys.None;
            return (short)(modifier != Keys.None && (Control.ModifierKeys & modifier) != 0 ? -32768 : 0);
        }

        /// <summary>Sends the key to the focused control on its key-down call (flags without the key-up bit 2).</summary>
        public static void keybd_event(byte virtualKey, byte scanCode, int flags, UIntPtr extraInfo)
        {
            if ((flags & 2) == 0) SendKeys.Send("{" + ((Keys)virtualKey).ToString().ToUpperInvariant() + "}");
        }
    }
}
