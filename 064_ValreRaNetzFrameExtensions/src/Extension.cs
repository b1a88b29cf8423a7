/*
 * Static extension helpers that add combo-box items without duplicates, test integer parity, count
 * words, copy entries between dictionaries and rows between data tables, append stored procedures,
 * and reset memory streams or scan int arrays for extremes. The methods share no state and can be
 * called in any order; the dictionary overloads return the target so calls can be chained.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ValreRa.NetzFrame.Data.@base.Objects;
using ControlExtension = System.Windows.Forms.ComboBox;

namespace ValreRa.NetzFrame.Extensions
{
    public static partial class Extension
    {
        public static void AddDistinct(this ControlExtension.ObjectCollection to, object o)
        {
            // A value already reported by Contains is skipped, so adding the same item twice
            // leaves one entry.
            if (!to.Contains(o))
            {
                to.Add(o);
            }
        }
        
        #region Numbers and text

        /// <summary>
        /// True for null and for a value whose text is empty.
        /// </summary>
        public static bool IsNullOrEmpty(this object value) => value == null || value.ToString() == "";

        /// <summary>
        /// Testing for a nonzero remainder keeps negatives correct: -3 % 2 is -1, so -3 counts as
        /// odd.
        /// </summary>
        public static bool IsOdd(this int number) => !((number % 2) == 0);

        public static bool IsEven(this int number) => ((number % 2) == 0);
        
        public static bool IsOdd(this short number) => !((number % 2) == 0);

        public static bool IsEven(this short number) => ((number % 2) == 0);

        public static bool IsOdd(this long number) => !((number % 2) == 0);

        public static bool IsEven(this long number) => ((number % 2) == 0);

        public static int WordCount(this string str)
        {
            // Only space, period and question mark separate words, and empty pieces are dropped:
            // "Hi.  Bye?" gives 2.
            return str.Split(new[] { ' ', '.', '?' }, StringSplitOptions.RemoveEmptyEntries).Length;
        }

        #endregion
        
        #region Dictionaries

        public static IDictionary<string, string> Add(this IDictionary<string, string> to, IEnumerable<KeyValuePair<string, string>> from)
        {
            foreach (var kvp in from)
            {
                // Each pair goes through the target's own Add, so how a repeated key is handled is
                // up to the target.
                to.Add(kvp);
            }
            return to;
        }
        
        public static IDictionary<string, string> Add(this IDictionary<string, string> to, Hashtable from)
        {
            foreach (DictionaryEntry de in @from)
            {
                // ToString is called on every key and value, so neither may be null.
                to.Add(de.Key.ToString(), de.Value.ToString());
            }
            return to;
        }

        public static IDictionary<string, string> Add(this IDictionary<string, string> to, IDictionary @from)
        {
            foreach (DictionaryEntry de in @from)
            {
                to.Add(de.Key.ToString(), de.Value.ToString());
            }
            return to;
        }

        public static IDictionary Add(this IDictionary to, IDictionary @from)
        {
            foreach (DictionaryEntry de in @from)
            {
                // Keys and values are stored as their strings, not as the original objects.
                to.Add(de.Key.ToString(), de.Value.ToString());
            }
            return to;
        }
        
        #endregion

        #region sets
        
        public static void Add(this DataTable to, DataTable @from)
        {
            foreach (DataRow dr in from.Rows)
            {
                // ImportRow copies each row's values and state into the target; the source table
                // is left unchanged.
                to.ImportRow(dr);
            }
        }
        
        
        [CLSCompliant(false)]
        public static void Add(this SqlServerStoredProcedures to, IEnumerable<ISqlServerStoredProcedure> @from)
        {
            to.AddRange(@from);
        }
        
        #endregion

        #region Streams and arrays

        public static void Clear(this MemoryStream source)
        {
            // The whole underlying buffer is zeroed, including capacity past the current length,
            // before the stream is rewound and truncated.
            var buffer = source.GetBuffer ();
            Array.Clear (buffer, 0, buffer.Length);
            source.Position = 0;
            source.SetLength (0);
        }
        public static int Max(this int[] array)
        {
            // The array must be non-empty; for {3, 9, 2} max starts at 3 and ends at 9.
            var max = array[0];
            for (var i = 1; i < array.Length; i++)
            {
                if (array[i] > max)
                    max = array[i];
            }
            return max;
        }
        
        public static int Min(this int[] array)
        {
            // Same scan as Max with the comparison reversed; {3, 9, 2} yields 2.
            var min = array[0];
            for (var i = 1; i < array.Length; i++)
            {
                if (array[i] < min)
                    min = array[i];
            }
            return min;
        }
        #endregion
    }
}
