// Stand-in for the ProEssentials chart controls: a value per (subset, point) or per index, growing as it is set.
using System.Collections.Generic;

namespace Gigasoft.ProEssentials.Props
{
    public class PeArray<T>
    {
        private readonly Dictionary<long, T> values = new Dictionary<long, T>();
        private readonly T fallback;

        public PeArray() { }
        public PeArray(T fallback) { this.fallback = fallback; }

        private static long Key(int subset, int point) { return ((long)subset << 32) | (uint)point; }

        public T this[int subset, int point]
        {
            get { T v; return values.TryGetValue(Key(subset, point), out v) ? v : fallback; }
            set { values[Key(subset, point)] = value; }
        }

        public T this[int index]
        {
            get { return this[0, index]; }
            set { this[0, index] = value; }
        }

        public bool Has(int subset, int point) { return values.ContainsKey(Key(subset, point)); }

        public int Count { get { return values.Count; } }

        public void Clear() { values.Clear(); }
    }
}
