/*
 * Holds lists of stored procedures under the byte keys from SprocsSet.SprocSetKey, so read modes
 * share one list and edit modes another. Each method first maps the mode to its key, so
 * DbMode.None throws there. Add appends to an existing list or starts a new one, and Remove drops
 * the whole list. Sprocs returns the held list itself, or null when the group has none.
 */
using System;
using System.Collections.Concurrent;
using ValreRa.NetzFrame.Data;
using ValreRa.NetzFrame.Data.@base.Objects;

namespace ValreRa.NetzFrame.Desk.Controls
{
	[Serializable]
	public class SqlServerStoredProceduresTable : ConcurrentDictionary<byte, SqlServerStoredProcedures>
	{
		public SqlServerStoredProceduresTable(DbMode mode, SqlServerStoredProcedures sprocs)
		{
			var key = SprocsSet.SprocSetKey(ref mode);
			TryAdd(key, sprocs);
		}

		/// <summary>
		/// Wraps the single procedure in a new list so that later Add calls for the same group
		/// append to it.
		/// </summary>
		public SqlServerStoredProceduresTable(DbMode mode, ISqlServerStoredProcedure sproc)
		{
			var key = SprocsSet.SprocSetKey(ref mode);
			var storedProcedures = new SqlServerStoredProcedures(sproc);
			TryAdd(key, storedProcedures);
		}

		public void Add(DbMode mode, ISqlServerStoredProcedure sproc)
		{
			var key = SprocsSet.SprocSetKey(ref mode);
			SqlServerStoredProcedures sprocs;
			TryGetValue(key, out sprocs);
			if (sprocs != null) sprocs.Add(sproc);
			else
			{
				sprocs = new SqlServerStoredProcedures(sproc);
				TryAdd(key, sprocs);
			}
		}

		public void Remove(DbMode mode)
		{
			var key = SprocsSet.SprocSetKey(ref mode);
			SqlServerStoredProcedures sprocs;
			TryGetValue(key, out sprocs);
			if (sprocs != null) TryRemove(key, out sprocs);
		}

		public SqlServerStoredProcedures Sprocs(DbMode mode)
		{
			var key = SprocsSet.SprocSetKey(ref mode);
			SqlServerStoredProcedures sprocs;
			TryGetValue(key, out sprocs);
			return sprocs;
		}
	}
}
