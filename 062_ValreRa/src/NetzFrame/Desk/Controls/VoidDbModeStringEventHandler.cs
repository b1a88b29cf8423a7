/*
 * Delegate taking a DbMode and a tag string and returning nothing.
 */
namespace ValreRa.NetzFrame.Desk.Controls
{
    public delegate void VoidDbModeStringEventHandler(DbMode mode, string tag);
}
