using System;
using System.Windows.Forms;

namespace ValreRa.LanraTra.Desk.Controls
{
	/// <summary>
	/// A holding place for open dialogs
	/// </summary>
	public static class Dialog
	{
		/// <summary>
		/// simple open file - return an empty string if cancelled !!
		/// </summary>
		/// <returns></returns>
		public static string OpenFile()
		{
				var ofd = new OpenFileDialog
				{
					InitialDirectory = Environment.CurrentDirectory,
					Filter = string.Format("All files {0}(*.*)|*.*", "ARG0"),
					FilterIndex = 2,
					RestoreDirectory = true
				};
				if (ofd.ShowDialog() == DialogResult.OK)
				{
					return ofd.FileName;
				}
				// An empty string means cancelled; callers check for it rather than for null.
				return "";
		}
		/// <summary>
		/// Open folder form ...
		/// </summary>
		/// <returns></returns>
		public static string OpenFolder(string description = "Folder")
		{
			var fbd = new FolderBrowserDialog
				{
					RootFolder = Environment.SpecialFolder.MyComputer,
					ShowNewFolderButton = true,
					Description = description
				};
			if (fbd.ShowDialog() == DialogResult.OK)
			{
				return fbd.SelectedPath;
			}
			// An empty string means cancelled.
			return "";
		}
	}
}
