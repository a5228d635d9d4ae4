// Replacement for the maker's controls library (EDSL.Controls): COMObject(Of T), holds a document object created on demand (Create is handed to Retry.RetryAction).
using System;
using System.Linq;
using System.Runtime.InteropServices;

namespace EDSL.Controls
{
    public class COMObject<T> where T : class
    {
        public T Obj { get; set; }

        /// <summary>Creates the object: T itself when it is a class, else the class named by its
        /// CoClass attribute, else the one class of T's assembly that implements T.</summary>
        public void Create()
        {
            Type t = typeof(T);
            Type make = null;
            if (!t.IsInterface && !t.IsAbstract) make = t;
            else
            {
                var co = (CoClassAttribute)Attribute.GetCustomAttribute(t, typeof(CoClassAttribute));
                if (co != null) make = co.CoClass;
                else make = t.Assembly.GetTypes().FirstOrDefault(c => c.IsClass && !c.IsAbstract && t.IsAssignableFrom(c) && c.GetConstructor(Type.EmptyTypes) != null);
            }
            if (make == null) throw new InvalidOperationException("No class can be created for " + t.FullName);
            Obj = (T)Activator.CreateInstance(make);
        }
    }
}
