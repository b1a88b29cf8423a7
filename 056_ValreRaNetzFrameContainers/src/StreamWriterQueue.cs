using System.Collections.Concurrent;
using System.IO;

namespace ValreRa.NetzFrame.Containers
{
    /// <summary>
    /// A Thread Safe queue of StreamWriter objects
    /// </summary>
    [System.Serializable()]
    public class StreamWriterQueue : ConcurrentQueue<StreamWriter>
    {
    }
}
