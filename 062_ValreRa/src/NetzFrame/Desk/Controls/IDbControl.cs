/*
 * Database-bound control combining DB and edit modes, the control members and a HasData flag.
 */
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IDbControl : 
        IEdDb,
        IControl,
        IKey,
        IId,
        IName,
        ITag
    {
        bool HasData { get; }
    }
}
