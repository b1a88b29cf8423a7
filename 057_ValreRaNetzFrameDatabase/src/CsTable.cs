/*
 * Lookup table that maps a byte index to a connection-template string.
 */
using System.Collections.Generic;
using System.Data.SqlClient;


namespace ValreRa.NetzFrame.Data.@base
{
    internal class CsTable : Dictionary<byte, string>
    {
    }
}
