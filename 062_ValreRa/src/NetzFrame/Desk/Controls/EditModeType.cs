/*
 * Read-write or read-only edit state; ReadWrite (0) is the default and ReadOnly is 1.
 */
using System;

namespace ValreRa.NetzFrame.Desk.Controls
{
    [Serializable]
    public enum EditModeType
    {
        ReadWrite = 0
        , ReadOnly 
    }
}
