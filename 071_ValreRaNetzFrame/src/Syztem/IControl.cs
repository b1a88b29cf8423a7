/*
 * Declares the identity contracts: IUnique gives the Guid key and Mapped flag that Prozess.Map
 * uses, and IControl adds a name, a Validated event and a uint Id.
 */
using EventHandler = System.EventHandler;

namespace ValreRa.NetzFrame.Syztem
{
    public interface IUnique
    {
        string Guid { get; set; }
        bool Mapped { get; set; }
    }

    [System.CLSCompliant(false)]
    public interface IControl : IId
    {
        string Name { get; }
        event EventHandler Validated;
    }

    [System.CLSCompliant(false)]
    public interface IId
    {
        uint Id { get; set; }
    }
}
