/*
 * Pairs a control's DbMode with its read-write or read-only edit mode.
 */
namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IEdDb
    {
        DbMode Mode { get; set; }
        EditModeType EditMode { get; set; }
    }
}
