/*
 * Delegate whose handler hands back a DataGridView through an out parameter.
 */
using System.Windows.Forms;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public delegate void PopHeaderEventHandler(out DataGridView dgv);
}
