/*
 * Editable control with a caption, a caption colour and a read-only switch. GetControll<T> and the
 * GetControl event expose an inner control; Qpro uses GetControll to reach the grid inside a
 * Search.
 */
using ValreRa.NetzFrame.Events;
using ValreRa.NetzFrame.Syztem;
using System.Drawing;
using System.Windows.Forms;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IEditControl : 
        IControl,
        IKey,
        IId,
        IName,
        ITag
    {
        bool ReadOnly { get; set; }

        string Caption { get; set; }

        Color CaptionColor { get; set; }

        T GetControll<T>() where T : class;
        event VoidToutEventHandler<Control> GetControl;
    }
}
