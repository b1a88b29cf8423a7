/*
 * Keeps controls under string keys in a thread-safe dictionary and finds the ones of type T. Both
 * searches use the same filter: Find returns the matching keys, and Find2 returns the controls
 * cast to T.
 */
using System;
using System.Collections.Concurrent;
using System.Linq;
using System.Windows.Forms;
using ValreRa.NetzFrame.Containers;

namespace ValreRa.NetzFrame.Desk.Controls
{
	[Serializable]
	public class ControlTable : ConcurrentDictionary<string, Control>
	{
		public Strings Find<T>(out bool? unique, out ulong count)
		{
			unique = null;
			count = 0;
			var temp = new Strings();
			foreach (var item in this.Where(item => item.Value is T))
			{
				count += 1;
				temp.Add(item.Key);
				// unique stays null when nothing matches, is true after exactly one match, and
				// becomes false once a second match is found.
				unique = count == 1;
			}
			return temp;
		}

		public Ts<T> Find2<T>(out bool? unique, out ulong count)
		{
			unique = null;
			count = 0;
			var temp = new Ts<T>();
			foreach (var item in this.Where(item => item.Value is T))
			{
				count += 1;
				temp.Add((T)((object)item.Value));
				unique = count == 1;
			}
			return temp;
		}
	}
}
