// Replacement for Karvonite: the state of one kept object at one moment (its field values, elements, items,
// entries), as live references, so it can be written to the file or put back in place for undo/redo.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;

namespace MP.Karvonite
{
    internal sealed class ObjectState
    {
        public object Target;
        public StoreKind Kind;
        public readonly List<KeyValuePair<FieldInfo, object>> Fields = new List<KeyValuePair<FieldInfo, object>>();
        /// <summary>Array elements (row-major) or list/set items; null when the object has none.</summary>
        public object[] Items;
        /// <summary>Dictionary entries; null when the object is no dictionary.</summary>
        public KeyValuePair<object, object>[] Entries;

        /// <summary>Puts this state back into Target, keeping Target itself (callers' references stay valid).</summary>
        public void Apply()
        {
            ApplyFields();
            ApplyContent();
        }

        /// <summary>Field values, and the elements of an array.</summary>
        public void ApplyFields()
        {
            foreach (var f in Fields) f.Key.SetValue(Target, f.Value);
            if (Target is Array)
            {
                var a = (Array)Target;
                int i = 0;
                foreach (int[] idx in Indices(a)) a.SetValue(Items[i++], idx);
            }
        }

        /// <summary>The items or entries of a collection (cleared and refilled).</summary>
        public void ApplyContent()
        {
            if (Target is Array) return;
            if (Entries != null)
            {
                var d = (IDictionary)Target;
                d.Clear();
                foreach (var e in Entries) d.Add(e.Key, e.Value);
            }
            else if (Items != null)
            {
                if (Target is IList)
                {
                    var l = (IList)Target;
                    l.Clear();
                    foreach (object o in Items) l.Add(o);
                }
                else
                {
                    // HashSet<>, LinkedList<>, Queue<>, Stack<>: cleared and refilled through their own methods.
                    Type t = Target.GetType();
                    t.GetMethod("Clear", Type.EmptyTypes).Invoke(Target, null);
                    MethodInfo add = t.GetMethod("Add") ?? t.GetMethod("AddLast", new[] { PersistRules.CollectionBase(t).GetGenericArguments()[0] })
                        ?? t.GetMethod("Enqueue") ?? t.GetMethod("Push");
                    IEnumerable order = Items;
                    if (add.Name == "Push") { var r = (object[])Items.Clone(); Array.Reverse(r); order = r; }
                    foreach (object o in order) add.Invoke(Target, new[] { o });
                }
            }
        }

        /// <summary>True when both states hold the same values (references compared by identity).</summary>
        public bool SameAs(ObjectState other)
        {
            if (Fields.Count != other.Fields.Count) return false;
            for (int i = 0; i < Fields.Count; i++)
                if (Fields[i].Key != other.Fields[i].Key || !SameValue(Fields[i].Value, other.Fields[i].Value)) return false;
            if (!SameList(Items, other.Items)) return false;
            if ((Entries == null) != (other.Entries == null)) return false;
            if (Entries != null)
            {
                if (Entries.Length != other.Entries.Length) return false;
                for (int i = 0; i < Entries.Length; i++)
                    if (!SameValue(Entries[i].Key, other.Entries[i].Key) || !SameValue(Entries[i].Value, other.Entries[i].Value)) return false;
            }
            return true;
        }

        private static bool SameList(object[] a, object[] b)
        {
            if (a == null || b == null) return a == b;
            if (a.Length != b.Length) return false;
            for (int i = 0; i < a.Length; i++) if (!SameValue(a[i], b[i])) return false;
            return true;
        }

        private static bool SameValue(object a, object b)
        {
            if (a == null || b == null) return a == b;
            Type t = a.GetType();
            if (t.IsValueType || t == typeof(string)) return a.Equals(b);
            return ReferenceEquals(a, b);
        }

        /// <summary>Every index of an array of any rank, last dimension fastest.</summary>
        public static IEnumerable<int[]> Indices(Array a)
        {
            if (a.Length == 0) yield break;
            int rank = a.Rank;
            var idx = new int[rank];
            for (int d = 0; d < rank; d++) idx[d] = a.GetLowerBound(d);
            while (true)
            {
                yield return (int[])idx.Clone();
                int k = rank - 1;
                while (k >= 0)
                {
                    if (++idx[k] <= a.GetUpperBound(k)) break;
                    idx[k] = a.GetLowerBound(k);
                    k--;
                }
                if (k < 0) yield break;
            }
        }
    }
}
