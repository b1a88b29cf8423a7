using System;
using System.Collections.Concurrent;
using System.Windows.Forms;
using ValreRa.LanraTra.Local;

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
