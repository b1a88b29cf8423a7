using System.Collections.Generic;

namespace ValreRa.NetzFrame.Containers
{
    /// <summary>
    /// Collection Class 
    /// </summary>
    [System.Serializable()]
    public class Ts<T> : List<T>
    {
    }
}
