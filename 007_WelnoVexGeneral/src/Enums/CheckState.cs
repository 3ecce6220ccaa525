/*
 * Three-state flag whose default value, zero, is NotSet rather than False.
 */
using System.Windows.Forms;

namespace WelnoVex.General.Enums
{
    public enum CheckState
    {
        True = 2, False = 1, NotSet = 0
    }
}
