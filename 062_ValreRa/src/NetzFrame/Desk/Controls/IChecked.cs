/*
 * Contract for an object exposing one settable checked state.
 */
namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IChecked
    {
        bool Checked { get; set; }
    }
}
