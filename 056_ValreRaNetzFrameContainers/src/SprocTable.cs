/*
 * Thread safe dictionary of stored procedure objects, keyed by string.
 */
using System.Collections.Concurrent;
using ValreRa.NetzFrame.Data.@base.Objects;

namespace ValreRa.NetzFrame.Containers
{
    [System.Serializable()]
    public class SprocTable : ConcurrentDictionary<string, ISqlServerStoredProcedure>
    {
    }
}
