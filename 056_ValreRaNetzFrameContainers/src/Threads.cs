/*
 * Thread safe dictionary of threads; byte keys allow at most 256 entries.
 */
using System.Collections.Concurrent;
using System.Threading;


namespace ValreRa.NetzFrame.Containers
{
    [System.Serializable()]
    public class Threads : ConcurrentDictionary<byte, Thread>
    {
    }
}
