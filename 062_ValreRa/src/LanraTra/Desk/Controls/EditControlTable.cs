using System;
using System.Collections.Concurrent;

namespace ValreRa.LanraTra.Desk.Controls
{
    /// <summary>
    /// Edit Control Table
    /// </summary>
    [Serializable]
    public class EditControlTable : ConcurrentDictionary<string, IEditControl>
    {
    }
}
