/*
 * Contract holding one settable boolean, DrillMe, on the implementing object.
 */
namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IDrill
    {
        bool DrillMe { get; set; }
    }
}
