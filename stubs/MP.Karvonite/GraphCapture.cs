// Replacement for Karvonite: walks the kept object graph from its starting objects and records every
// reachable kept object's state once (shared and cyclic references are met once).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace MP.Karvonite
{
    internal sealed class GraphCapture
    {
        public readonly List<ObjectState> States = new List<ObjectState>();
        public readonly Dictionary<object, int> Ids = new Dictionary<object, int>(new IdentityComparer());
        private readonly PersistRules rules;
        private readonly Queue<object> pending = new Queue<object>();

        public GraphCapture(PersistRules rules, IEnumerable<object> starts)
        {
            this.rules = rules;
            foreach (object o in starts) Visit(o);
            while (pending.Count > 0) States.Add(Capture(pending.Dequeue()));
        }

        private void Visit(object v)
        {
            if (v == null) return;
            Type t = v.GetType();
            switch (rules.KindOf(t))
            {
                case StoreKind.Object:
                case StoreKind.Array:
                    if (!Ids.ContainsKey(v))
                    {
                        Ids.Add(v, Ids.Count);
                        pending.Enqueue(v);
                    }
                    break;
                case StoreKind.Struct:
                    foreach (FieldInfo f in rules.Fields(t)) Visit(f.GetValue(v));
                    break;
            }
        }

        private ObjectState Capture(object target)
        {
            Type t = target.GetType();
            var s = new ObjectState { Target = target, Kind = rules.KindOf(t) };
            if (target is Array)
            {
                var a = (Array)target;
                s.Items = new object[a.Length];
                int i = 0;
                foreach (int[] idx in ObjectState.Indices(a)) s.Items[i++] = a.GetValue(idx);
            }
            else
            {
                foreach (Type level in rules.Levels(t))
                    foreach (FieldInfo f in rules.Fields(level))
                        s.Fields.Add(new KeyValuePair<FieldInfo, object>(f, f.GetValue(target)));
                if (PersistRules.CollectionBase(t) != null)
                {
                    if (target is IDictionary)
                    {
                        var entries = new List<KeyValuePair<object, object>>();
                        foreach (DictionaryEntry e in (IDictionary)target) entries.Add(new KeyValuePair<object, object>(e.Key, e.Value));
                        s.Entries = entries.ToArray();
                    }
                    else
                    {
                        var items = new List<object>();
                        foreach (object o in (IEnumerable)target) items.Add(o);
                        s.Items = items.ToArray();
                    }
                }
            }
            foreach (var f in s.Fields) Visit(f.Value);
            if (s.Items != null) foreach (object o in s.Items) Visit(o);
            if (s.Entries != null) foreach (var e in s.Entries) { Visit(e.Key); Visit(e.Value); }
            return s;
        }

        internal sealed class IdentityComparer : IEqualityComparer<object>
        {
            bool IEqualityComparer<object>.Equals(object x, object y) { return ReferenceEquals(x, y); }
            public int GetHashCode(object o) { return RuntimeHelpers.GetHashCode(o); }
        }
    }
}
