/*
 * Message display contract: a write-only Message plus ShowMessage overloads taking one to three
 * strings.
 */
namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IMessage
    {
        string Message { set; }

        void ShowMessage(string what);
        void ShowMessage(string what, string what2);
        void ShowMessage(string what, string what2, string what3);
    }
}
