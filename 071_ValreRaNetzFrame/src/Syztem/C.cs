/*
 * Offers two generic extension helpers: Typ casts any object to T, and Lone makes a deep copy
 * through a BinaryFormatter round trip. Both write the error text to debug output and rethrow the
 * exception unchanged.
 */
using ValreRa.NetzFrame.Syztem;
using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace ValreRa.NetzFrame.Syztem
{
    public static class C
    {
        public static T Typ<T>(this Object o)
        {
            try
            {
                // null check for weird field values on field types
                if (o == null) { throw new ArgumentNullException("o"); }
                // A mismatched type raises InvalidCastException, which is logged and rethrown.
                return (T)o;
            }
            catch (Exception ex)
            {
                Debug.WriteLine("C.typ<T> cast error: " + ex.Message);
                throw;
            }
        }

        public static T Lone<T>(this T t) where T : class
        {
            try
            {
                if (t == default(T)) { throw new ArgumentNullException("t"); }
                var bf = new BinaryFormatter();
                var ms = new MemoryStream();
                // Every object reachable from t must be marked serializable, or this call throws.
                bf.Serialize(ms, t);
                ms.Flush();
                // Rewinding lets Deserialize read the bytes that were just written.
                ms.Position = 0;
                return (T)bf.Deserialize(ms);
            }
            catch (Exception ex)
            {
                Debug.WriteLine("C.lone<T> error: " + ex.Message);
                throw;
            }
        }
    }
}
