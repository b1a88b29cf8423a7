// Stand-in for Interop.SHDocVw (the IE browser's type library), which no registry serves:
// the command ids, options and status flags that 049 WebBrowser passes to QueryStatusWB/ExecWB,
// with the values of the real type library.
namespace SHDocVw
{
    public enum OLECMDID
    {
        OLECMDID_PRINT = 6,
        OLECMDID_ZOOM = 19,
    }

    public enum OLECMDEXECOPT
    {
        OLECMDEXECOPT_DODEFAULT = 0,
        OLECMDEXECOPT_PROMPTUSER = 1,
        OLECMDEXECOPT_DONTPROMPTUSER = 2,
    }

    [System.Flags]
    public enum OLECMDF
    {
        OLECMDF_SUPPORTED = 1,
        OLECMDF_ENABLED = 2,
    }
}
