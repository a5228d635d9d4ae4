// Stand-in for the report generator: late-bound reads of the callers' objects (host documents, project objects).
using System;
using System.Globalization;
using System.Linq;
using System.Reflection;

namespace CYDAFEN.ReportGenerator
{
    internal static class Late
    {
        /// <summary>A property or field of any object by name, or null when it has none.</summary>
        internal static object Get(object obj, string name)
        {
            if (obj == null) return null;
            try
            {
                Type t = obj.GetType();
                PropertyInfo p = t.GetProperty(name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
                if (p != null && p.GetIndexParameters().Length == 0) return p.GetValue(obj, null);
                FieldInfo f = t.GetField(name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
                if (f != null) return f.GetValue(obj);
                return t.InvokeMember(name, BindingFlags.GetProperty | BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase, null, obj, new object[0]);
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>Calls a method of any object by name, or returns null when it fails.</summary>
        internal static object Call(object obj, string name, params object[] args)
        {
            if (obj == null) return null;
            try
            {
                return obj.GetType().InvokeMember(name, BindingFlags.InvokeMethod | BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase, null, obj, args);
            }
            catch (Exception)
            {
                return null;
            }
        }

        internal static string Text(object value)
        {
            if (value == null) return "";
            IFormattable f = value as IFormattable;
            return f != null ? f.ToString(null, CultureInfo.CurrentCulture) : value.ToString();
        }

        internal static double Number(object value)
        {
            try { return value == null ? 0 : Convert.ToDouble(value, CultureInfo.InvariantCulture); }
            catch (Exception) { return 0; }
        }

        /// <summary>A type of the running program by full name (a host or controls stand-in the caller references).</summary>
        internal static Type FindType(params string[] fullNames)
        {
            foreach (Assembly a in AppDomain.CurrentDomain.GetAssemblies())
                foreach (string n in fullNames)
                {
                    Type t = a.GetType(n, false, true);
                    if (t != null && !t.IsInterface && !t.IsAbstract) return t;
                }
            Assembly[] roots = new[] { Assembly.GetEntryAssembly(), Assembly.GetCallingAssembly() }.Where(x => x != null).ToArray();
            foreach (Assembly root in AppDomain.CurrentDomain.GetAssemblies().Concat(roots).ToArray())
                foreach (AssemblyName an in SafeRefs(root))
                {
                    Assembly a;
                    try { a = Assembly.Load(an); } catch (Exception) { continue; }
                    foreach (string n in fullNames)
                    {
                        Type t = a.GetType(n, false, true);
                        if (t != null && !t.IsInterface && !t.IsAbstract) return t;
                    }
                }
            return null;
        }

        private static AssemblyName[] SafeRefs(Assembly a)
        {
            try { return a.GetReferencedAssemblies(); } catch (Exception) { return new AssemblyName[0]; }
        }
    }
}
