using System.Collections.Concurrent;
using ValreRa.NetzFrame.Data.@base;

namespace ValreRa.NetzFrame.Containers
{
    /// <summary>
    /// A Thread Safe dictionary of database engines
    /// </summary>
    [System.Serializable()]
    public class DbEngine : ConcurrentDictionary<byte, IMssqlServer>
    {
    }
}
