/*
 * Subset of the FolderViewMode codes; Tiles shares 0x7026 with FolderViewMode.Title.
 */
using System.Collections.Generic;

namespace CustomControls.OS
{
    public enum DefaultViewType
    {
        Icons = 0x00007021,
        List = 0x00007023,
        Details = 0x00007024,
        Thumbnails = 0x00007025,
        Tiles = 0x00007026,
    }
}
