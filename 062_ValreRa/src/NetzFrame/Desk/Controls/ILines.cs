/*
 * Contract exposing text content as a settable array of lines.
 */
namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface ILines
    {
        string[] Lines { get; set; }
    }
}
