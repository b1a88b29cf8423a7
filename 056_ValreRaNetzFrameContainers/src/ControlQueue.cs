using System.Collections.Concurrent;
using System.Windows.Forms;

namespace ValreRa.NetzFrame.Containers
{
    /// <summary>
    /// A Thread Safe queue of controls
    /// </summary>
    [System.Serializable()]
    public class ControlQueue : ConcurrentQueue<Control>
    {
    }
}
