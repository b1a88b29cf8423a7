/*
 * Lookup of stored procedures by tag and DbMode. Sproc returns a single procedure, while the
 * Sprocs overloads return a SqlServerStoredProcedures. Those overloads can also take a key with
 * one value or a Ts<T> of values, and most take a reset flag. Remove takes only a mode.
 */
using ValreRa.NetzFrame.Containers;
using ValreRa.NetzFrame.Data.@base.Objects;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface ISprocsSet
    {
        ISqlServerStoredProcedure Sproc(string tag, DbMode mode);
        
        void Remove(DbMode mode);

        SqlServerStoredProcedures Sprocs<T>(string tag, DbMode mode, string key, Ts<T> vals, bool reset = false);

        SqlServerStoredProcedures Sprocs<T>(string tag, DbMode mode, string key, T value);

        SqlServerStoredProcedures Sprocs(DbMode mode, bool reset = false);

        SqlServerStoredProcedures Sprocs(string tag, DbMode mode, bool reset = false);

        SqlServerStoredProcedures Sprocs(bool reset);
    }
}
