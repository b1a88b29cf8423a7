using System;
using System.Collections.Concurrent;

namespace ValreRa.LanraTra.Desk.Controls
{
    /// <summary>
    /// General DB table
    /// </summary>
    [Serializable]
    public class DbControlTable : ConcurrentDictionary<string, DbControl>
    {
    }
}
