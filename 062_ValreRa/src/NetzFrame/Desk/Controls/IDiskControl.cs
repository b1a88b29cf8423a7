namespace ValreRa.NetzFrame.Desk.Controls
{
    /// <summary>
    /// A control whose children Store.Disk binds to the user's settings file, under its Name.
    /// </summary>
    public interface IDiskControl : IControl
    {
    }
}
