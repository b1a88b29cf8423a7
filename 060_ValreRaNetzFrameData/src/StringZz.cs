using System;
using System.Linq;
using ValreRa.NetzFrame.Exceptions;
namespace ValreRa.NetzFrame.Data {
    [System.Serializable]
    public static class StringZz {
        #region Interface

        /// <summary>
        /// Split the string and returns the object selected by the section
        /// </summary>
        public static string Split (string str, char delimit, long section) {
            // Section is 0-based; out of range throws IndexOutOfRangeException.
            return str.Split (delimit)[section];
        }

        /// <summary>
        /// Split the string with delimeter
        /// </summary>
        /// <param name="delimeter">character which serves as delimeter</param>
        /// <param name="index">Pick string ordered by index</param>
        /// <param name="inOut">Ref to the string to be split</param>
        /// <param name="output">Out selected substring</param>
        /// <returns>Number of delimeters left in the remaining string</returns>
        public static long Split (char delimeter, long index, ref string inOut, out string output) {
            var split = inOut.Split (delimeter);
            output = split[index - 1];
            // Index is 1-based here; index 2 on "a;b;c" outputs "b". The rest is rejoined with the
            // same delimiter, so the returned count matches the pieces.
            inOut = split.Where ((t, i) => i != index - 1).Aggregate ("", (current, t) => current + t + delimeter);
            // Drops the separator added after the last kept piece, and also any empty trailing
            // pieces.
            inOut = inOut.TrimEnd (delimeter);
            return CharCount (delimeter, inOut);
        }

        /// <summary>
        /// Return number of occurences of character in string
        /// </summary>
        /// <param name="Char">Character to be searched for</param>
        /// <param name="input">String in which the search is carried out</param>
        public static long CharCount (char Char, string input) {
            return input.Count (p => p == Char);
        }

        /// <summary>
        /// Split mode
        /// </summary>
        public enum SplitMode {
            First,
            Last,
            // The names that callers give to the first and the last substring.
            Left = First,
            Right = Last,
        }

        /// <summary>
        /// Split the string with delimeter
        /// </summary>
        /// <param name="mode">Split mode (first or last substring)</param>
        /// <param name="delimeter">character which serves as delimeter</param>
        /// <param name="inOut">Ref to the string to be split</param>
        /// <param name="output">Out selected substring</param>
        /// <returns>Number of delimeters left in the remaining string</returns>
        public static long Split (SplitMode mode, char delimeter, ref string inOut, out string output) {
            var lsa = inOut.Split (delimeter);
            // Cleared first so it serves as the aggregation seed; Split always yields at least one
            // element, so only an unknown mode reaches the throw.
            inOut = "";
            if (mode == SplitMode.First && lsa.Length > 0) {
                output = lsa[0];
                // Joined with the delimiter; "a,b,c" with ',' leaves "b,c" and
                // returns 1.
                inOut = lsa.Where ((t, i) => i != 0).Aggregate (inOut, (current, t) => current + t + delimeter);
            }
            else if (mode == SplitMode.Last && lsa.Length > 0) {
                output = lsa[lsa.Length - 1];
                inOut = lsa.Where ((t, i) => i != lsa.Length - 1).Aggregate (inOut, (current, t) => current + t + delimeter);
            }
            else throw new AppException ("Split logic error #1");

            // Trailing empty pieces vanish too, so "a;b;" first-split leaves "b".
            inOut = inOut.TrimEnd (delimeter);
            return CharCount (delimeter, inOut);
        }

        /// <summary>
        /// Replace string with another string
        /// </summary>
        public static string ReplaceStringIf (string stringIs, string inThis, string stringReplace, out bool stringChanged) {
            stringChanged = false;
            // Ordinal check so the flag matches Replace, which also compares ordinally.
            if (inThis.IndexOf (stringIs, System.StringComparison.Ordinal) > -1) {
                inThis = inThis.Replace (stringIs, stringReplace);
                stringChanged = true;
            }
            return inThis;
        }

        /// <summary>
        /// Uppercase first letter
        /// </summary>
        /// <param name="s">String object to be uppercased</param>
        public static string UppercaseFirst (string s) {
            // Check for empty string.  
            if (string.IsNullOrEmpty (s)) {
                // Null also returns empty, never null.
                return string.Empty;
            }
            // Uppercase the first character and rebuild the string.  
            char[] stringArray = s.ToCharArray ();
            // Uses the current culture's casing rules.
            stringArray[0] = char.ToUpper (stringArray[0]);
            return new string (stringArray);
        }

        #endregion
    }
}
