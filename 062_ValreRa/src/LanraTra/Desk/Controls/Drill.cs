using System;
using System.Collections.Generic;
using System.Diagnostics;
using ValreRa.NetzFrame.Data;
using ValreRa.NetzFrame.Data.@base.Objects;
using ValreRa.NetzFrame.Data.HardDrive;
using ValreRa.NetzFrame.Syztem;
using Ss = ValreRa.NetzFrame.Desk.Controls.Store;

namespace ValreRa.LanraTra.Desk.Controls
{
	using System.Globalization;
	using System.Windows.Forms;

	#region Drill Class ...
	/// <summary>
	/// Get down through the Class control hierarchy and find the requested type
	/// or go up the hierarchy to find the first requested type
	/// could do this forever ...
	/// </summary>
	[Serializable]
	public static class Drill
	{

		/// <summary>
		/// Drills down through a set of controls looking for control of type
		/// T - where found control has been found the search ceases.
		/// Types that are excluded should have IDrill controls with property
		/// DrillMe = false.
		/// T must be derived from base control type.
		/// This is solid
		/// </summary>
		/// <typeparam name="T"></typeparam>
		/// <param name="cntrls"></param>
		/// <param name="found"></param>
		/// <returns>True if found false if not found</returns>
		public static bool DownControl<T>(Control.ControlCollection cntrls, out T found) where T : class
		{
			foreach (Control cntrl in cntrls)
			{
				Debug.WriteLine("FindControl<T> control name: " + cntrl.Name);
				// if icontrol and dont drill me exists and = false then skip this control ...
				if (cntrl is IDrill)
					if (C.Typ<IDrill>(cntrl).DrillMe == false)
						continue;
				// if has controls go get them inspect them for qualifing object ...
				if (cntrl.Controls.Count > 0)
					if (DownControl(cntrl.Controls, out found))
						return true;
				// ok check for control type found ...
				if (cntrl is T)
				{
					found = (T)(object)cntrl;
					return true;
				}
			}
			// A skipped or empty branch leaves found as null when there is no match.
			found = default(T);
			return false;
		}
		/// <summary>
		/// Find all Controls of Type T
		/// </summary>
		/// <typeparam name="T"></typeparam>
		/// <param name="cntrls"></param>
		/// <param name="found"></param>
		/// <returns></returns>
		public static bool DownControls<T>(Control.ControlCollection cntrls,
			ref List<T> found)
		{
			foreach(Control cntrl in cntrls)
			{
				Debug.WriteLine("DownControls<T> control name: " + cntrl.Name);
				// if icontrol and dont drill me exists and = false then skip this control ...
				if (cntrl is IDrill)
					if (C.Typ<IDrill>(cntrl).DrillMe == false)
						continue;
				// if has controls go get them inspect them for qualifing object ...
				if (cntrl.Controls.Count > 0)
					DownControls(cntrl.Controls, ref found);
				// ok check for control type found ...
				if (cntrl is T) 
					found.Add((T)(object)cntrl);
			}
			// if list found ...
			return found != null && found.Count > 0;
		}
		/// <summary>
		/// Find all Controls of Type T
		/// </summary>
		/// <typeparam name="T"></typeparam>
		/// <param name="cntrls"></param>
		/// <param name="found"></param>
		/// <returns></returns>
		public static bool DownControls<T>(Control.ControlCollection cntrls,
			ref ControlTable found)
		{
			foreach (Control cntrl in cntrls)
			{
				Debug.WriteLine("DownControls<T> control name: " + cntrl.Name);
				// if icontrol and dont drill me exists and = false then skip this control ...
				if (cntrl is IDrill)
					if (C.Typ<IDrill>(cntrl).DrillMe == false)
						continue;
				// if has controls go get them inspect them for qualifying object ...
				if (cntrl.Controls.Count > 0)
					DownControls<T>(cntrl.Controls, ref found);
				if (!(cntrl is T))
					continue;
				// ok check for control type found 
				// key is name + id if exists + tag if exists ...
				// found is last ...
				var key = cntrl.Name +
					((cntrl is IId)
						? ((IId)cntrl).Id.ToString(CultureInfo.InvariantCulture)
						: "") +
					((cntrl.Tag != null)
						? cntrl.Tag.ToString()
						: "");
				// if contains ignore 
				if (found.ContainsKey(key))
					continue;
				// else 
				found.TryAdd(key, cntrl);
				Debug.WriteLine("Drill.DownControls added: " + key + " to ControlTable.");
			}
			// if list found ...
			return found != null && found.Count > 0;
		}
		/// <summary>
		/// Find all Controls with a unique key
		/// </summary>
		/// <param name="cntrls"></param>
		/// <param name="found"></param>
		/// <returns></returns>
		public static bool DownIUniqueControls(Control.ControlCollection cntrls,
			ref ControlTable found)
		{
			foreach (Control cntrl in cntrls)
			{
				Debug.WriteLine("DownControls<T> control name: " + cntrl.Name);
				// if icontrol and dont drill me exists and = false then skip this control ...
				if (cntrl is IDrill)
					if (C.Typ<IDrill>(cntrl).DrillMe == false)
						continue;
				// if has controls go get them inspect them for qualifying object ...
				if (cntrl.Controls.Count > 0)
					DownIUniqueControls(cntrl.Controls, ref found);
				// ok check for control type found 
				// found is last ...
				var key = C.Typ<IUnique>(cntrl).Guid;
				// if no unique key ignore...
				if (key == String.Empty)
					continue;
				// if contains ignore 
				if (found.ContainsKey(key))
					continue;
				found.TryAdd(key, cntrl);
				Debug.WriteLine("Drill.DownIUniqueControls added: " + key + " to ControlTable.");
			}
			// if list found ...
			return found != null && found.Count > 0;
		}


		/// <summary>
		/// Up to find the first of requested Type
		/// </summary>
		/// <typeparam name="T"></typeparam>
		/// <param name="cntrl"></param>
		/// <param name="found"></param>
		/// <returns></returns>
		public static bool UpControl<T>(Control cntrl, out T found) where T : class
		{
			// top of the hierarchy reached ...
			if (cntrl == null)
			{
				found = default(T);
				return false;
			}
			Debug.WriteLine("UpControl<T> control name: " + cntrl.Name);
			// if icontrol and dont drill me exists and = false then skip this control ...
			if (cntrl is IDrill)
				if (C.Typ<IDrill>(cntrl).DrillMe == false)
				{
					found = default(T);
					return false;
				}
			// Only the parent is tested, never the starting control; a DrillMe of false on the way
			// up ends the search with no result.
			if (cntrl.Parent is T)
			{
				found = (T)(object)cntrl.Parent;
			}
			else
				UpControl<T>(cntrl.Parent, out found);
			return found != null;
		}
		/// <summary>
		/// Get up to first with key and return it
		/// </summary>
		/// <typeparam name="T"></typeparam>
		/// <param name="cntrl"></param>
		/// <param name="key"></param>
		/// <returns></returns>
		public static bool UpControl<T>(Control cntrl, ref string key) where T : class
		{
			// top of the hierarchy reached ...
			if (cntrl == null)
				return !string.IsNullOrEmpty(key);
			// if icontrol and dont drill me exists and = false then skip this control ...
			if (cntrl is IDrill)
				if (C.Typ<IDrill>(cntrl).DrillMe == false)
				{
					return !string.IsNullOrEmpty(key);
				}
			// The matched parent must also implement IKey, or the cast throws.
			if (cntrl.Parent is T)
			{
				key = ((IKey)cntrl.Parent).Key;
			}
			else
				UpControl<T>(cntrl.Parent, ref key);
			// The result depends only on key, so a non-empty key passed in reports true even when
			// nothing was found.
			return !string.IsNullOrEmpty(key);
		}

	}
	#endregion


	/// <summary>
	/// Db response connecter
	/// </summary>
	[Serializable]
	public static class DbCc
	{
		/// <summary>
		/// A single shared config is filled in again on each Val call, so every caller sees the
		/// most recent values.
		/// </summary>
		private static readonly IDbConnectConfig mdbCc;
		static DbCc()
		{
			mdbCc = new DbConnectInitZFile(null);
			mdbCc.Enabled = true;
			mdbCc.DatabaseProductDescription = "Microsoft SQL Server";
			mdbCc.DataProviderType = DataProviderType.SqlServer;
		}
		/// <summary>
		/// Determines if to use test data - for dev purposes
		/// </summary>
		public static bool UseTestData
		{
			get { return Ss.Disk.Get<bool>("dblogonControl1", "boxedCheckBox15TestData", false); }
		}
		/// <summary>
		/// Determines if to show deleted data - for dev purposes
		/// </summary>
		public static bool ShowTrashedData
		{
			get { return Ss.Disk.Get<bool>("dblogonControl1", "boxedCheckBox26TrashedData", false); }
		}

		public static void CheckOnClose()
		{
			// if option to clear db user settings on exit
			if (!Ss.Disk.Get<bool>("Options1", "boxedCheckBox15ClearDbOnExit", false)) return;
			// Only the stored password is blanked; the server, database and user name are kept.
			Ss.Disk.Set<string>("dblogonControl1", "boxedTextBox44Password", "", false);
			Ss.Disk.Write();
		}
		/// <summary>
		/// Fetch teh database connection details from store ...
		/// </summary>
		/// <returns></returns>
		public static IDbConnectConfig Val()
		{
			mdbCc.Server = Ss.Disk.Get<string>("dblogonControl1", "boxedTextBox11Server", false);
			mdbCc.Database = Ss.Disk.Get<string>("dblogonControl1", "boxedTextBox22Database", false);
			mdbCc.UserName = Ss.Disk.Get<string>("dblogonControl1", "boxedTextBox33UserName", false);
			mdbCc[false] = Ss.Disk.Get<string>("dblogonControl1", "boxedTextBox44Password", false);
			return mdbCc;
		}
		/// <summary>
		/// Do need to login ...
		/// </summary>
		public static bool HasNeededValues
		{
			get
			{
				// Reloads from the store first so the check reflects the current saved values.
				Val();
				return (!string.IsNullOrEmpty(mdbCc.Server)
					&& !string.IsNullOrEmpty(mdbCc.Database)
					&& !string.IsNullOrEmpty(mdbCc.UserName)
					&& !string.IsNullOrEmpty(mdbCc[true]));
			}
		}

	}
}
