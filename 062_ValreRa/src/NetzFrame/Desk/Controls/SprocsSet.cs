/*
 * Caches stored procedure objects per group of database modes and builds lists of them with one
 * parameter set to given values. SprocSetKey maps every read mode to key 1 and every edit mode to
 * key 2. The dictionary itself holds one procedure per key, filled on first use by Sproc.
 * mSprocsTable holds the lists that the Sprocs overloads build, under the same keys. Procedure
 * names come from a "prefix.Table" tag, and each Sproc call refreshes @Test and @Trash from DbCc.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using ValreRa.NetzFrame.Containers;
using ValreRa.NetzFrame.Data;
using ValreRa.NetzFrame.Data.@base.Objects;
using ValreRa.NetzFrame.Exceptions;
using ValreRa.NetzFrame.Extensions;
using static ValreRa.NetzFrame.Local;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk.Controls
{
    [Serializable]
    public class SprocsSet : ConcurrentDictionary<byte, ISqlServerStoredProcedure>, ISprocsSet
    {
        private SqlServerStoredProceduresTable mSprocsTable;

        /// <summary>
        /// Returns the cached procedure for the mode's group, creating and caching it on first use.
        /// The name depends only on read versus edit, so all modes of one group share one object.
        /// </summary>
        public ISqlServerStoredProcedure Sproc(string tag, DbMode mode)
        {
            if (mode == DbMode.None) throw new ArgumentException(@"mode == DBMode.None");
            ISqlServerStoredProcedure sproc;
            var setKey = SprocSetKey(ref mode);
            TryGetValue(setKey, out sproc);
            if (sproc == null)
            {
                sproc = new StoredProcedure(SprocName(tag, mode));
                // The new procedure goes by ref to AddStoredProcedureParams before it is cached,
                // so later calls reuse it without repeating this step.
                Store.Db.Server(1).AddStoredProcedureParams(ref sproc);
                TryAdd(setKey, sproc);
            }

            // These lines also run on cached procedures, so changes to DbCc.UseTestData and
            // DbCc.ShowTrashedData take effect on the next call. A parameter the indexer yields as
            // null is left alone.
            if (sproc.Parameters["@Test"] != null) sproc.Parameters["@Test"].Value = DbCc.UseTestData;
            // EditTrash forces @Trash to 1, and every other mode copies DbCc.ShowTrashedData.
            if (sproc.Parameters["@Trash"] != null)
                if (mode == DbMode.EditTrash) sproc.Parameters["@Trash"].Value = 1;
                else sproc.Parameters["@Trash"].Value = DbCc.ShowTrashedData;
            System.Diagnostics.Debug.WriteLine("Sproc: " + sproc.Name + " parameter count: " + sproc.Parameters.Count);
            return sproc;
        }

        /// <summary>
        /// Drops the cached procedure for the whole group. Remove(EditAdd) also clears what
        /// EditTrash would use, and the next Sproc call rebuilds it. Lists in mSprocsTable are not
        /// touched.
        /// </summary>
        public void Remove(DbMode mode)
        {
            if (mode == DbMode.None) throw new ArgumentException(@"mode == DBMode.None");
            ISqlServerStoredProcedure sproc;
            var setKey = SprocSetKey(ref mode);
            TryGetValue(setKey, out sproc);
            if (sproc != null) TryRemove(setKey, out sproc);
        }

        /// <summary>
        /// Builds or refreshes the list for the mode's group, with parameter key set from each
        /// value in vals. A null key or null vals throws.
        /// </summary>
        public SqlServerStoredProcedures Sprocs<T>(string tag, DbMode mode, string key, Ts<T> vals, bool reset = false)
        {
            // Clearing mSprocsTable discards the lists of both groups, not just this mode's.
            if (reset) mSprocsTable = null;

            if (key != null && vals != null)
            {
                // The earlier tests rule out a count of zero, so the last test is true exactly
                // when vals holds other than one item. With 3 values, a list of n is compared with
                // 3n and the list is rebuilt. With one value, the existing entries are updated in
                // place.
                if (mSprocsTable == null || mSprocsTable.Sprocs(mode) == null || mSprocsTable.Sprocs(mode).Count == 0 ||
                    mSprocsTable.Sprocs(mode).Count != mSprocsTable.Sprocs(mode).Count*vals.Count)
                {
                    // Only this group's list is cleared; the other group's list stays.
                    if (mSprocsTable != null) mSprocsTable.Remove(mode);
                    var sprocToAdd = Sproc(tag, mode);
                    foreach (var val in vals)
                    {
                        // Each value is set on the result of Lone() rather than on sprocToAdd
                        // itself, and that result is what the list keeps.
                        var sproc = sprocToAdd.Lone();
                        sproc.Parameters[key].Value = C.Typ<T>(val);
                        if (mSprocsTable == null) mSprocsTable = new SqlServerStoredProceduresTable(mode, sproc);
                        else mSprocsTable.Add(mode, sproc);
                    }
                }
                else
                {
                    if (vals.Count == 1)
                    {
                        var sprocs = mSprocsTable.Sprocs(mode);
                        foreach (var val in vals)
                        {
                            foreach (var sproc in sprocs)
                            {
                                sproc.Parameters[key].Value = C.Typ<T>(val);
                            }
                        }
                    }
                    else if (vals.Count > 1)
                    {
                        foreach (var val in vals)
                        {
                            var sprocs = new SqlServerStoredProcedures(mSprocsTable.Sprocs(mode));
                            foreach (var sproc in sprocs)
                            {
                                sproc.Parameters[key].Value = C.Typ<T>(val);
                            }
                            mSprocsTable.Sprocs(mode).Add(sprocs);
                        }
                    }
                    else
                        throw new AppException("Sprocs<T>(string Tag, DBMode mode, string Key, Ts<T> vals) conditional error.");
                }
            }
            else throw new ArgumentException(@"Sprocs<T>(DBMode mode, string Key, Ts<T> vals) - Key != null && vals != null error.");

            // Each entry's Debug output is written first. The value returned is the list held in
            // mSprocsTable itself.
            if (mSprocsTable != null)
            {
                foreach (var sproc in mSprocsTable.Sprocs(mode))
                {
                    sproc.Debug(writeToFile: false);
                }
            }
            return mSprocsTable != null ? mSprocsTable.Sprocs(mode) : null;
        }

        /// <summary>
        /// On the first call for a group, this single-value form adds one entry made by Lone().
        /// Later calls overwrite parameter key on every entry already in the list, however many
        /// there are.
        /// </summary>
        public SqlServerStoredProcedures Sprocs<T>(string tag, DbMode mode, string key, T value)
        {
            if (key != null)
            {
                if (mSprocsTable == null || mSprocsTable.Sprocs(mode) == null ||
                    mSprocsTable.Sprocs(mode).Count == 0)
                {
                    var sproc = Sproc(tag, mode).Lone();
                    sproc.Parameters[key].Value = C.Typ<T>(value);
                    if (mSprocsTable == null) mSprocsTable = new SqlServerStoredProceduresTable(mode, sproc);
                    else mSprocsTable.Add(mode, sproc);
                }
                else
                {
                    var sprocs = mSprocsTable.Sprocs(mode);
                    foreach (var sproc in sprocs)
                    {
                        sproc.Parameters[key].Value = C.Typ<T>(value);
                    }
                }
            }
            else throw new ArgumentException(@"Sprocs<T>(DBMode mode, string Key, Ts<T> vals) - Key != null && vals != null error.");

            // A null key has already thrown by this point, so mSprocsTable is set.
            foreach (var sproc in mSprocsTable.Sprocs(mode))
            {
                sproc.Debug(writeToFile: false);
            }
            return mSprocsTable.Sprocs(mode);
        }

        /// <summary>
        /// Looks up the list and never builds anything. With reset, it drops the group's list and
        /// returns null.
        /// </summary>
        public SqlServerStoredProcedures Sprocs(DbMode mode, bool reset = false)
        {
            if (mSprocsTable == null) return null;
            if (!reset) return mSprocsTable.Sprocs(mode);
            mSprocsTable.Remove(mode);
            return null;
        }

        public SqlServerStoredProcedures Sprocs(string tag, DbMode mode, bool reset = false)
        {
            // Builds the table when none exists, and adds this mode's set when the table lacks it.
            if (mSprocsTable == null) mSprocsTable = new SqlServerStoredProceduresTable(mode, Sproc(tag, mode));
            else if (mSprocsTable.Sprocs(mode) == null || mSprocsTable.Sprocs(mode).Count == 0)
                mSprocsTable.Add(mode, Sproc(tag, mode));
            // With reset, the list just ensured is removed again and null is returned. The only
            // lasting effect is that Sproc has cached the procedure.
            if (!reset) return mSprocsTable.Sprocs(mode);
            mSprocsTable.Remove(mode);
            return null;
        }

        /// <summary>
        /// Without reset, collects the lists of both groups into a new collection. With reset,
        /// GetAssigned (key 1) and EditAssign (key 2) remove both groups' lists.
        /// </summary>
        public SqlServerStoredProcedures Sprocs(bool reset = false)
        {
            if (mSprocsTable == null) return null;
            if (reset)
            {
                mSprocsTable.Remove(DbMode.GetAssigned);
                mSprocsTable.Remove(DbMode.EditAssign);
                return null;
            }
            var sprocKeys = mSprocsTable.Keys;
            var setOfSprocs = new SqlServerStoredProcedures();
            foreach (var key in sprocKeys)
            {
                SqlServerStoredProcedures sprocs;
                mSprocsTable.TryGetValue(key, out sprocs);
                if (sprocs != null) setOfSprocs.Add(sprocs);
            }
            return setOfSprocs;
        }

        /// <summary>
        /// GetAll and GetAssigned share key 1, and the five edit modes share key 2. None and any
        /// other value throw. mode is passed by ref but never changed.
        /// </summary>
        internal static byte SprocSetKey(ref DbMode mode)
        {
            switch (mode)
            {
                case DbMode.GetAll:
                case DbMode.GetAssigned:
                    return 1;
                case DbMode.EditAdd:
                case DbMode.EditChange:
                case DbMode.EditAssign:
                case DbMode.EditUnAssign:
                case DbMode.EditTrash:
                    return 2;
                case DbMode.None:
                    throw new AppException("SprocSetKey(ref DBMode mode) switch value error.");
                default:
                    throw new AppException("SprocSetKey(ref DBMode mode) switch value default error.");
            }
        }

        /// <summary>
        /// tag must contain a dot. For "dbo.Users", reads give "dbo.GetUsers" and edits give
        /// "dbo.EditUser", because TrimEnd strips every trailing 's'. A tag without a dot fails at
        /// the second Split index.
        /// </summary>
        private static string SprocName(string tag, DbMode dbm)
        {
            var key = tag.Split('.')[0];
            var tableName = tag.Split('.')[1];
            switch (dbm)
            {
                case DbMode.GetAll:
                case DbMode.GetAssigned:
                    return key + ".Get" + tableName;
                case DbMode.EditAdd:
                case DbMode.EditChange:
                case DbMode.EditAssign:
                case DbMode.EditUnAssign:
                case DbMode.EditTrash:
                    return key + ".Edit" + tableName.TrimEnd('s');
                case DbMode.None:
                    throw new AppException("SprocName(string Tag, DBMode dbm) switch value none error.");
                default:
                    throw new AppException("SprocName(string Tag, DBMode dbm) switch value default error.");
            }
        }
    }

    /// <summary>
    /// Groups SprocsSet instances under string keys and adds no members of its own.
    /// </summary>
    [Serializable]
    public class SprocsLib : ConcurrentDictionary<string, SprocsSet>
    {
    }
}
