/*
 * Wraps a value of type T as an IUnique entry and asks Prozess.Map to register it when
 * constructed. Equality rests on a random hash code that is drawn once for each instance.
 */
using System;

namespace ValreRa.NetzFrame.Syztem
{
    [Serializable]
    [CLSCompliant(false)]
    public class ObjectZ<T> : IUnique
    {
        private int hashCode;

        private bool mMapped;
        private T mT;
        private string mGuid = string.Empty;

        public ObjectZ(T type)
        {
            mT = type;
            // Map.Add skips any object whose Guid is null or empty, and mGuid starts empty.
            Prozess.Map.Add(this);
        }

        public string Guid
        {
            get
            {
                return mGuid;
            }
            set
            {
                mGuid = value;
            }
        }

        public bool Mapped
        {
            get
            {
                return mMapped;
            }
            set
            {
                mMapped = value;
            }
        }

        public override int GetHashCode()
        {
            // Zero means no value has been drawn yet; the first nonzero value is cached and
            // returned on later calls.
            if (hashCode == 0)
                hashCode = Math.Abs(HashCodeBuilder.GetHashCode());
            return hashCode;
        }

        public bool Equals(T obj)
        {
            return obj.GetHashCode() == GetHashCode();
        }

        public override bool Equals(object obj)
        {
            if (obj == null) return false;
            if (obj is T)
            {
                return GetHashCode() == obj.GetHashCode();
            }

            return false;
        }
    }
}
