/*
 * Common file dialog notification codes, counting down from CDN_FIRST, which is the unsigned
 * 32-bit form of -601.
 */
namespace CustomControls.OS
{
    public enum DialogChangeStatus:long
    {
        CDN_FIRST  =        (0xFFFFFDA7L),
        CDN_INITDONE =      (CDN_FIRST - 0x0000),
        CDN_SELCHANGE  =    (CDN_FIRST - 0x0001),
        CDN_FOLDERCHANGE  = (CDN_FIRST - 0x0002),
        CDN_SHAREVIOLATION =(CDN_FIRST - 0x0003),
        CDN_HELP     =      (CDN_FIRST - 0x0004),
        /// <summary>
        /// 0xFFFFFDA7 - 5 = 0xFFFFFDA2; the long backing keeps these values positive instead of
        /// wrapping negative.
        /// </summary>
        CDN_FILEOK   =      (CDN_FIRST - 0x0005),
        CDN_TYPECHANGE  =   (CDN_FIRST - 0x0006),
    }
}
