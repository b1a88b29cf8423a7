/*
 * Contract exposing one settable Text string.
 */
namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IText
    {
        string Text { get; set; }
    }
}
