using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;

namespace ValreRa.NetzFrame.Containers
{
    /// <summary>
    /// A MultiMap is the same as a dictionary but instead of storing a 1-1 relationship, a 1-N relationship is stored for a given key;
    /// i.e. consider storing school enrollment data: it's a 1-to-N relationship between schools and student names;
    /// </summary>
    /// <typeparam name="TK">The type of the key</typeparam>
    /// <typeparam name="TV"> The type of the value</typeparam>
    public class MultiMap<TK, TV>
    {
        public bool Add(TK key, TV value)
        {
            List<TV> list;
            // An existing key gets the value appended to its stored list.
            if (mDict.TryGetValue(key, out list))
            {
                lock (list)
                {
                    list.Add(value);
                }
            }
            else
            {
                list = new List<TV> {value};
                // Fails when another thread inserted this key since the lookup; the value is then
                // not stored and false is returned.
                if (!mDict.TryAdd(key, list)) return false;
            }
            return true;
        }

        /// <summary>
        /// Returns the stored list itself, not a copy, or null for an unknown key.
        /// </summary>
        public List<TV> GetList(TK key)
        {
            List<TV> list;
            return mDict.TryGetValue(key, out list) ? list : null;
        }

        public TV GetValue(TK key, System.Predicate<TV> match)
        {
            List<TV> list;
            // Default of TV both when the key is unknown and when nothing matches.
            return !mDict.TryGetValue(key, out list) ? default(TV) : list.Find(match);
        }

        public List<TV> GetList(TK key, System.Predicate<TV> match)
        {
            List<TV> list;
            // Null for an unknown key, an empty list when nothing matches.
            return mDict.TryGetValue(key, out list) ? list.FindAll(match) : null;
        }

        public List<TV> Remove(TK key, out bool success)
        {
            List<TV> list;
            // On success the caller gets the whole removed list.
            if (mDict.TryRemove(key, out list))
            {
                success = true;
                return list;
            }
            else
            {
                success = false;
                return null;
            }
        }

        public TK[] GetKeys()
        {
            var array = new TK[mDict.Count];
            mDict.Keys.CopyTo(array, 0);
            return array;
        }

        /// <summary>
        /// Get keys as list
        /// </summary>
        public List<TK> GetKeys2()
        {
            var array = new TK[mDict.Count];
            mDict.Keys.CopyTo(array, 0);
            return array.ToList();
        }

        public void Clear()
        {
            mDict.Clear();
        }

        private readonly ConcurrentDictionary<TK, List<TV>> mDict = new ConcurrentDictionary<TK, List<TV>>();
    }
}
