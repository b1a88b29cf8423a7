/*
 * Keeps a process-wide registry of IUnique objects in a concurrent dictionary keyed by their Guid
 * string. Objects enter through Map.Add, which flags them as Mapped. Map.Value reads them back by
 * key and casts them with C.Typ.
 */
using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using ValreRa.NetzFrame.Exceptions;

namespace ValreRa.NetzFrame.Syztem
{
    [Serializable]
    public static class Prozess
    {
        [Serializable]
        public static class Map
        {
            private static readonly ObjectTable mMap;
            static Map()
            {
                mMap = new ObjectTable();
            }

            public static int Count
            {
                get
                {
                    return mMap.Count;
                }
            }

            public static System.Collections.Generic.IEnumerable<string> Keys
            {
                get
                {
                    // Callers get an array copy of the key list as it stands at this moment.
                    var keys = mMap.Keys;
                    var str = new string[keys.Count];
                    keys.CopyTo(str, 0);
                    return str;
                }
            }

            public static T Value<T>(string guid) where T : class
            {
                object obj;
                if (mMap.TryGetValue(guid, out obj))
                    return (C.Typ<T>(obj));
                // A missing key raises AppException instead of returning null.
                throw new AppException("Map.Value failed to get value from map error.");
            }

            public static void Add(IUnique io)
            {
                if (String.IsNullOrEmpty(io.Guid))
                    return;
                // A duplicate Guid keeps the existing entry and leaves the new object's Mapped
                // flag unchanged; the only other effect is a debug message.
                if (!mMap.ContainsKey(io.Guid))
                {
                    // If another thread adds the same Guid between the check and this call, TryAdd
                    // returns false and AppException is thrown.
                    if (mMap.TryAdd(io.Guid, io))
                        io.Mapped = true;
                    else
                    {
                        throw new AppException("Map.Add add failed error.");
                    }
                }
                else
                    Debug.WriteLine("mMap already has key: " + io.Guid);
            }
        }

        [Serializable]
        public class ObjectTable : ConcurrentDictionary<string, object>
        {
            public ObjectTable()
            {
            }
        }
    }
}
