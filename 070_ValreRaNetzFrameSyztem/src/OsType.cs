using System;


namespace ValreRa.NetzFrame.Syztem
{
    /// <summary>
    /// enum for O.S. types
    /// </summary>
    [Serializable()]
    public enum OsType
    {
        /// <summary>
        /// Members take numbers by order; reordering changes stored serialized values.
        /// </summary>
        Wce,
        W95,
        W98,
        Nt4,
        W2000,
        W2003,
        W2008,
        W7,
        W8,
        Wxp,
        Unknown
    }
}
