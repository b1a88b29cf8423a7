/*
 * A tagged control bound to a named DB set that raises the DataPop event type declared on DBpop.
 */
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IDBdataPopControl : 
        IDBsetControl,
        ITag            // Tag
    {
        event DBpop.DataPopEventHandler DataPop;
    }
}
