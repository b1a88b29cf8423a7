/*
 * Tagged contract carrying the name of a DB set as a settable string.
 */
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IDBsetControl : ITag
    {
        string DBsetname { get; set; }
    }
}
