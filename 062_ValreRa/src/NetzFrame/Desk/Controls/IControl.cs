/*
 * A subset of the WinForms Control members plus the key, id, name and tag contracts, so callers
 * can use a control through this interface, including marshalling calls with Invoke.
 */
using ValreRa.NetzFrame.Syztem;
using System;
using System.Windows.Forms;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IControl : 
        IKey,
        IId,
        IName,
        ITag
    {
        Control.ControlCollection Controls { get; }

        bool CausesValidation { get; set; }

        string Text { get; set; }

        Control Parent { get; }

        event EventHandler Validated;
        bool Focus();
        void Select();
        object Invoke(Delegate method, params object[] args);
    }
}
