using System;
using System.Collections.Generic;

namespace Utils.Collections
{
    /// <summary>
    /// A dictionary whose values are sets; AddKey gives a key a new empty set from the factory.
    /// </summary>
    public class HashSetDictionary<TKey, TValue> : Dictionary<TKey, HashSet<TValue>>
    {
        private readonly Func<HashSet<TValue>> _setFactory;

        public HashSetDictionary(Func<HashSet<TValue>> setFactory, IEqualityComparer<TKey> comparer) : base(comparer)
        {
            _setFactory = setFactory;
        }

        public void AddKey(TKey key)
        {
            Add(key, _setFactory());
        }
    }
}
