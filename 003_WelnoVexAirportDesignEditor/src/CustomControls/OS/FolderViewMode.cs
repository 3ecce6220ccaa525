/*
 * Folder view mode codes: Default is 0x7018, and the other seven run consecutively from 0x7021 to
 * 0x7027.
 */
using System.Collections.Generic;

namespace CustomControls.OS
{
    public enum FolderViewMode
    {
        Default = 0x00007018,
        Icon = 0x00007021,
        SmallIcon = 0x00007022,
        List = 0x00007023,
        Details = 0x00007024,
        Thumbnails = 0x00007025,
        Title = 0x00007026,
        Thumbstrip = 0x00007027,
    }
}
