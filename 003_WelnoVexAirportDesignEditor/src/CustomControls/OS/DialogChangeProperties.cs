/*
 * Common file dialog messages, numbered from WM_USER (0x0400) plus 100; for example,
 * CDM_GETFOLDERPATH = 1124 + 2 = 1126.
 */
namespace CustomControls.OS
{
    public enum DialogChangeProperties
    {
        CDM_FIRST = (0x0400+100),
        CDM_GETSPEC = (CDM_FIRST+0x0000),
        CDM_GETFILEPATH = (CDM_FIRST+0x0001),
        CDM_GETFOLDERPATH = (CDM_FIRST+0x0002),
        CDM_GETFOLDERIDLIST = (CDM_FIRST+0x0003),
        CDM_SETCONTROLTEXT = (CDM_FIRST+0x0004),
        CDM_HIDECONTROL = (CDM_FIRST+0x0005),
        CDM_SETDEFEXT = (CDM_FIRST+0x0006),
    }
}
