/*
 * Bundles a DataTable with a procedure's output values. When no output set is given, the public
 * constructor creates an empty one. It records the returned value under "RTN" only when that key
 * is missing, so an RTN that was supplied wins.
 */
using System;
using System.Data;
using ValreRa.NetzFrame.Data.@base.Objects;

namespace ValreRa.NetzFrame.Desk.Controls
{
    [Serializable]
    public class DataTableSprocOutputs
    {
        private readonly DataTable mDataTable;
        private readonly SprocOutputs mSprocOutputs;

        private DataTableSprocOutputs()
        {
        }

        public DataTableSprocOutputs(DataTable data, SprocOutputs sprocOuts, object sprocReturned)
        {
            mDataTable = data;
            mSprocOutputs = sprocOuts ?? new SprocOutputs();
            if (!mSprocOutputs.KeyExists("RTN")) mSprocOutputs.Add("RTN", sprocReturned);
        }

        public SprocOutputs SprocOuts => mSprocOutputs;
        public DataTable Table => mDataTable;
    }
}
