/*
 * Database control that carries a DataId, shows messages, raises Go or triggers it through DoGo,
 * and receives query results through a write-only Data setter, which Qpro calls on the control's
 * UI thread.
 */
using ValreRa.NetzFrame.Events;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IDbPopControl : 
        IDbControl,
        IEdDb,
        IControl,
        IKey,
        IId,
        IName,
        ITag,
        IMessage
    {
        long DataId { get; set; }

        DataTableSprocOutputs Data { set; }

        event VoidControlParamEventHandler Go;

        void DoGo();
    }
}
