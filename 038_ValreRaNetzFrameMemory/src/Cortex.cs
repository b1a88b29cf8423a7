/*
 * Keeps a string-keyed dictionary of Neuron wrappers; Add wraps the type, key and object in a new
 * Neuron and stores it.
 */
using System;
using System.Collections.Generic;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Memory
{
    [Serializable]
    public sealed class Cortex<T> : ObjectZ<T>
    {
        private readonly Dictionary<string, Neuron<T>> mdictStem;

        public Cortex(T type)
            : base(type)
        {
            mdictStem = new Dictionary<string, Neuron<T>>();
        }

        public Cortex(T type, String key, ObjectZ<T> ob)
            : base(type)
        {
            mdictStem = new Dictionary<string, Neuron<T>>();
            this.Add(type, key, ob);
        }

        public bool Add(T type, String key, ObjectZ<T> ob)
        {
            Neuron<T> neuron = new Neuron<T>(type, key, ob);
            // Dictionary.Add throws on a null or duplicate key, so true is returned only after a
            // successful insert.
            mdictStem.Add(key, neuron);
            return true;
        }
    }
}
