/*
 * Strips every trailing copy of one character from a string, and the out flag tells whether
 * anything was removed.
 */
using System;
namespace ValreRa.NetzFrame.Data {
    [Serializable]
    public static class CharZ {
        /// <summary>
        /// Remove trailing occurrences of char if the string ends with it
        /// </summary>
        public static string RemoveLastCharacterIf (char lastCharacterIs, string inThis, out bool stringChanged) {
            stringChanged = false;
            int lenght = inThis.Length;
            // An empty string is returned as it is, with the flag left false.
            if (lenght > 0) {
                char[] characters = inThis.ToCharArray ();
                char lastCharacter = characters[lenght - 1];
                if (lastCharacter == lastCharacterIs) {
                    // TrimEnd removes all trailing copies, so "ab;;" with ';' becomes "ab", not
                    // "ab;".
                    inThis = inThis.TrimEnd (lastCharacterIs);
                    stringChanged = true;
                }
            }
            return inThis;
        }
    
    }
}
