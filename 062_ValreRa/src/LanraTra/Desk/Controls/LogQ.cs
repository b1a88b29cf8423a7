using System;
using System.Collections.Concurrent;
using System.Windows.Forms;

namespace ValreRa.LanraTra.Desk.Controls
{
    /// <summary>
    /// Log Queue
    /// </summary>
    [Serializable]
    public class LogQ : ConcurrentQueue<string>
    {
    }
}
