/*
 * Tagged database control that supplies its own stored procedure; Qpro runs Sproc() and hands the
 * results back through Invoke.
 */
using ValreRa.NetzFrame.Data.@base.Objects;
using ValreRa.NetzFrame.Syztem;
using System;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface ISprock : IEdDb
        , ITag
    {
        object Invoke(Delegate method, params object[] args);

        ISqlServerStoredProcedure Sproc();

        void Remove();
    }
}
