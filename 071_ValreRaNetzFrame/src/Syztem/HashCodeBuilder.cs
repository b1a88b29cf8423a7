/*
 * Returns the hash of a newly generated Guid, so successive calls give unrelated values.
 */
using System;

namespace ValreRa.NetzFrame.Syztem
{
    [Serializable]
    public static class HashCodeBuilder
    {
        public static int GetHashCode()
        {
            return Guid.NewGuid().GetHashCode();
        }
    }
}
