using System.Collections.Generic;

namespace ValreRa.NetzFrame.Containers
{
    /// <summary>
    /// Collection of IDs
    /// </summary>
    [System.Serializable()]
    public class IDs : List<string>
    {
    }
}
