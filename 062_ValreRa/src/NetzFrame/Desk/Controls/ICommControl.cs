/*
 * Contract for a control that raises a Send event with plain EventHandler arguments.
 */
using System;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface ICommControl
    {
        event EventHandler Send;
    }
}
