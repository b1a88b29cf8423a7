/*
 * Contract for objects that expose one parameterless Init method.
 */
namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IInit
    {
        void Init();
    }
}
