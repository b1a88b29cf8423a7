using System.Collections.Generic;
using ValreRa.NetzFrame.Data.@base.Objects;

namespace ValreRa.NetzFrame.Containers
{
    /// <summary>
    /// Collection of parameters to be added to sql sproc
    /// </summary>
    [System.Serializable()]
    public class SqlServerSprocParams : List<SqlServerSprocParam>
    {
    }
}
