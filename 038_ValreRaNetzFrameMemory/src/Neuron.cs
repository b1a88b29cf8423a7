/*
 * Pairs a string key with an ObjectZ in private properties set only by the constructor, on an
 * ObjectZ base of the same type.
 */
using System;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Memory
{
    [Serializable]
    public class Neuron<T> : ObjectZ<T>
    {
        private String Key { get; set; }
        private ObjectZ<T> Ob { get; set; }

        public Neuron(T type, String key, ObjectZ<T> ob)
            : base(type)
        {
            this.Key = key;
            this.Ob = new ObjectZ<T>(type);
            this.Ob = ob;
        }
    }
}
