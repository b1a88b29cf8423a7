using System.Collections.Concurrent;

namespace ValreRa.NetzFrame.Containers
{
    /// <summary>
    /// A Thread Safe queue of strings
    /// </summary>
    [System.Serializable()]
    public class StringQueue : ConcurrentQueue<string>
    {
    }
}
