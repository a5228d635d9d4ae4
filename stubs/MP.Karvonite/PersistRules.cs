// Replacement for Karvonite: which types and fields an object space keeps (the model is the named assembly
// and every assembly built against this one; framework collections, arrays and plain values come along).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Reflection;

namespace MP.Karvonite
{
    internal enum StoreKind { None, Value, Struct, Object, Array }

    internal sealed class PersistRules
    {
        private static readonly string ThisAssembly = typeof(PersistRules).Assembly.GetName().Name;
        private static readonly HashSet<Type> Collections = new HashSet<Type>
        {
            typeof(List<>), typeof(Collection<>), typeof(ObservableCollection<>), typeof(BindingList<>),
            typeof(Dictionary<,>), typeof(SortedDictionary<,>), typeof(SortedList<,>), typeof(HashSet<>),
            typeof(LinkedList<>), typeof(Queue<>), typeof(Stack<>), typeof(ArrayList), typeof(Hashtable)
        };

        private readonly string modelAssembly;
        private readonly Dictionary<Assembly, bool> models = new Dictionary<Assembly, bool>();
        private readonly Dictionary<Type, StoreKind> kinds = new Dictionary<Type, StoreKind>();
        private readonly Dictionary<Type, FieldInfo[]> fields = new Dictionary<Type, FieldInfo[]>();

        public PersistRules(string modelAssembly)
        {
            this.modelAssembly = modelAssembly;
        }

        public bool IsModelAssembly(Assembly a)
        {
            bool r;
            if (!models.TryGetValue(a, out r))
            {
                r = string.Equals(a.GetName().Name, modelAssembly, StringComparison.OrdinalIgnoreCase)
                    || a.GetReferencedAssemblies().Any(n => n.Name == ThisAssembly);
                models[a] = r;
            }
            return r;
        }

        public static bool IsPlainValue(Type t)
        {
            return t.IsPrimitive && t != typeof(IntPtr) && t != typeof(UIntPtr) || t.IsEnum || t == typeof(string)
                || t == typeof(decimal) || t == typeof(DateTime) || t == typeof(TimeSpan) || t == typeof(Guid);
        }

        /// <summary>How a value of this runtime type is kept; None means it is not written to the file.</summary>
        public StoreKind KindOf(Type t)
        {
            StoreKind k;
            if (kinds.TryGetValue(t, out k)) return k;
            kinds[t] = StoreKind.None; // guards recursion through struct fields
            k = Classify(t);
            kinds[t] = k;
            return k;
        }

        private StoreKind Classify(Type t)
        {
            if (IsPlainValue(t)) return StoreKind.Value;
            if (t.IsPointer || t.IsByRef || typeof(Delegate).IsAssignableFrom(t)) return StoreKind.None;
            if (t.IsArray) return CanHold(t.GetElementType()) ? StoreKind.Array : StoreKind.None;
            if (t.IsValueType)
            {
                bool known = IsModelAssembly(t.Assembly) || t.Namespace == "System.Drawing"
                    || (t.IsGenericType && (t.GetGenericTypeDefinition() == typeof(KeyValuePair<,>) || t.FullName.StartsWith("System.ValueTuple`")));
                if (!known) return StoreKind.None;
                foreach (FieldInfo f in Fields(t))
                    if (!CanHold(f.FieldType)) return StoreKind.None;
                return StoreKind.Struct;
            }
            if (typeof(Component).IsAssignableFrom(t) || typeof(MarshalByRefObject).IsAssignableFrom(t) && !IsModelAssembly(t.Assembly))
                return StoreKind.None;
            if (IsModelAssembly(t.Assembly)) return StoreKind.Object;
            if (t.IsGenericType && t.FullName != null && t.FullName.StartsWith("System.Tuple`"))
                return t.GetGenericArguments().All(CanHold) ? StoreKind.Object : StoreKind.None;
            Type c = CollectionBase(t);
            if (c != null && (!c.IsGenericType || c.GetGenericArguments().All(CanHold))) return StoreKind.Object;
            return StoreKind.None;
        }

        /// <summary>True when a field, element or item of this declared type may hold something that is kept.</summary>
        public bool CanHold(Type declared)
        {
            if (declared == typeof(object)) return true;
            // An interface or abstract class may hold kept objects when it is the model's own or the framework's
            // (a host type library's interface, e.g. a zone of a building document, is not kept).
            if (declared.IsInterface || (declared.IsAbstract && !declared.IsSealed && declared != typeof(Array)))
                return IsModelAssembly(declared.Assembly) || declared.Assembly == typeof(object).Assembly
                    || declared.Assembly.GetName().Name.StartsWith("System", StringComparison.Ordinal);
            if (declared.IsGenericParameter) return true;
            return KindOf(declared) != StoreKind.None;
        }

        /// <summary>The framework collection this type is or derives from, else null.</summary>
        public static Type CollectionBase(Type t)
        {
            for (Type b = t; b != null && b != typeof(object); b = b.BaseType)
            {
                Type d = b.IsGenericType ? b.GetGenericTypeDefinition() : b;
                if (Collections.Contains(d)) return b;
            }
            return null;
        }

        /// <summary>Whether the fields declared at this level of a kept object's type are written.</summary>
        public bool KeepsLevel(Type level)
        {
            if (IsModelAssembly(level.Assembly)) return true;
            return level.IsValueType || level.IsGenericType && level.FullName != null && level.FullName.StartsWith("System.Tuple`");
        }

        /// <summary>Instance fields declared at this level, in declaration order, less [NonSerialized] ones.</summary>
        public FieldInfo[] Fields(Type level)
        {
            FieldInfo[] r;
            if (!fields.TryGetValue(level, out r))
            {
                r = level.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly)
                    .Where(f => !f.IsNotSerialized && !f.IsLiteral).OrderBy(f => f.MetadataToken).ToArray();
                fields[level] = r;
            }
            return r;
        }

        /// <summary>The levels of a kept object's type whose fields are written, most derived first.</summary>
        public IEnumerable<Type> Levels(Type t)
        {
            for (Type b = t; b != null && b != typeof(object) && b != typeof(ValueType); b = b.BaseType)
                if (KeepsLevel(b)) yield return b;
        }
    }
}
