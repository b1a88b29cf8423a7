/*
 * Delegate taking an IEditControl and returning nothing.
 */
namespace ValreRa.NetzFrame.Desk.Controls
{
    public delegate void VoidIEditConrtolEventHandler(IEditControl cntrl);
}
