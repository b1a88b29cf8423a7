/*
 * Thread safe dictionary of manual reset events; byte keys allow at most 256 entries.
 */
using System.Collections.Concurrent;
using System.Threading;

namespace ValreRa.NetzFrame.Containers
{
    [System.Serializable()]
    public class WaitHandles : ConcurrentDictionary<byte, ManualResetEvent>
    {
    }
}
