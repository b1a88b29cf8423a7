/*
 * Contract exposing a read-only flag that tells whether the implementer is closing.
 */
namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IClosing
    {
        bool IsClosing { get; }
    }
}
