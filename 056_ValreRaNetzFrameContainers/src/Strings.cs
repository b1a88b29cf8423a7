using System.Collections.Generic;

namespace ValreRa.NetzFrame.Containers
{
    /// <summary>
    /// Collection a strings
    /// </summary>
    [System.Serializable()]
    public class Strings : List<string>
    {
    }
}
