using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Xml;

namespace DaylightAnalysisResults
{
    /// <summary>
    /// Wrapper class for serialising this class to disk using the Xml format
    /// </summary>
    public abstract class XmlWrapper
    {
        /// <summary>
        /// Which way around are we serialising
        /// </summary>
        public enum WRType
        {
            Read,
            Write
        }

        /// <summary>
        /// Type of wrapper for clients convenience
        /// </summary>
        public abstract WRType Type { get; }

        //Serialise primitive types

        /// <summary>
        /// Serialise a string. If writing to xml this converts a string to
        /// object the Value property of the XmlNode
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public abstract void Serialise(string name, ref string val);

        /// <summary>
        /// Serialise an integer. If writing to xml this converts an
        ///  integer to the writes it to the Value property of the
        /// XmlNode
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public abstract void Serialise(string name, ref int val);
        public abstract void SerialiseEnum<T>(string name, ref T val) where T : struct;

        /// <summary>
        /// Serialise a floating point number. If writing to xml this
        /// converts a float to the string representation
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public abstract void Serialise(string name, ref float val);

        /// <summary>
        /// Serialise a double. If writing to xml this
        /// converts a double to the string representation
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public abstract void Serialise(string name, ref double val);

        /// <summary>
        /// Serialise a double ?. If writing to xml this
        /// converts a double ? to the string representation
        /// If the string representaitno is empty we assume
        /// its not set
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public abstract void Serialise(string name, ref Nullable<double> val);

        /// <summary>
        /// Serialise a boolean. If writing to xml this
        /// converts a boolean to the string representation
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public abstract void Serialise(string name, ref bool val);

        /// <summary>
        /// Serialise a boolean ?. If writing to xml this
        /// converts a boolean ?to the string representation
        /// If the value is not present its considered empty
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public abstract void Serialise(string name, ref Nullable<bool> val);

        public abstract void Serialise(string name, ref DateTime val);



        /// <summary>
        /// Serialise a string collection
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        /// <remarks>The value should already be set up with its required
        /// comparer</remarks>
        public abstract void Serialise(string name, ref Collection<String> val);

        /// <summary>
        /// Serialise an integer collection
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public abstract void Serialise(string name, ref Collection<int> val);

        /// <summary>
        /// Serialise a floating point number collection
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public abstract void Serialise(string name, ref Collection<double> val);

        /// <summary>
        /// Serialise an item which supports IXmlSerialise as an element
        /// If read a new empty object is constructed
        /// </summary>
        /// <typeparam name="T">The type to serialise</typeparam>
        /// <param name="name">the name to serialise with</param>
        /// <param name="val">the value being serialised</param>
        public abstract void Serialise<T>(string name, ref T val, params object[] newargs)
            where T : IXMLSerialise;


        public abstract void Serialise(string name, ref List<float> val);
        public abstract void Serialise(string name, ref List<double> val);

        public abstract void SerialiseArray<T>(string name, ref T[] val) where T : struct;

        /// <summary>
        /// Serialise a collection of elements which support IXmlSerialise
        /// If read a new empty object is constructed of the provided type
        /// </summary>
        /// <typeparam name="T">The type to serialise</typeparam>
        /// <param name="name">the name to serialise with</param>
        /// <param name="val">the value being serialised</param>
        public abstract void Serialise<T>(string name, ref Collection<T> val, params object[] newargs)
            where T : IXMLSerialise;

        /// <summary>
        /// Serialise a collection of elements which support IXmlSerialise
        /// If read a new empty object is constructed of the provided type
        /// </summary>
        /// <typeparam name="T">The type to serialise</typeparam>
        /// <param name="name">the name to serialise with</param>
        /// <param name="val">the value being serialised</param>
        public abstract void Serialise<T>(string name, ref List<T> val, params object[] newargs)
            where T : IXMLSerialise;

        /// <summary>
        /// Serialise an item which supports IXmlSerialise as an element
        /// together with the name of its type
        /// </summary>
        /// <typeparam name="T">The type to serialise</typeparam>
        /// <param name="name">the name to serialise with</param>
        /// <param name="val">the value being serialised</param>
        public abstract void SerialiseGeneric<T>(string name, ref T val, params object[] newargs)
           where T : IXMLSerialise;



        public abstract void SerialiseGeneric<T>(string name, ref Collection<T> val, params object[] newargs)
            where T : IXMLSerialise;


        public abstract void SerialiseGeneric<T>(string name, ref List<T> val, params object[] newargs)
            where T : IXMLSerialise;

        public abstract void SerialiseIndex<T>(string name, Collection<T> list, ref T val, Action<T> v) where T : IXMLSerialise;

        public abstract void SerialiseIndex<T>(string name, Collection<T> list, ref Collection<T> val) where T : IXMLSerialise;


        public abstract void SerialiseIndex<T>(string name, ref Dictionary<string, T> dict, params object[] newargs)
            where T : IXMLSerialise;


        public abstract void SerialiseIndex<TKey, TVal>(string name, ref Dictionary<TKey, TVal> dict, params object[] newargs)
            where TKey : struct
            where TVal : IXMLSerialise;
    }

    /// <summary>
    /// Reads values from the attributes and child elements of _node. Every nested reader it creates
    /// shares the same _delayLoad list, so unresolved references from the whole tree collect in one
    /// place for Finalise.
    /// </summary>
    public class XmlWrapperReader : XmlWrapper
    {
        public XmlNode _node;
        public XmlDocument _doc;
        public List<XmlWrapperDelayLoadBase> _delayLoad;
        public XmlWrapperReader(XmlDocument d, XmlNode n, List<XmlWrapperDelayLoadBase> dl)
        {
            _node = n;
            _doc = d;
            _delayLoad = dl;
        }


        /// <summary>
        /// Type of wrapper for clients convenience
        /// </summary>
        public override WRType Type
        {
            get
            {
                return WRType.Read;
            }
        }



        /// <summary>
        /// Serialise a string. If writing to xml this converts a string to
        /// object the Value property of the XmlNode
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public override void Serialise(string name, ref string val)
        {
            // A missing attribute leaves val unchanged, so the caller's default survives when
            // reading files that lack this field.
            XmlNode n = _node.Attributes.GetNamedItem(name);
            if (n == null)
            {
                return;
            }
            val = n.Value;
        }

        /// <summary>
        /// Serialise an integer. If writing to xml this converts an
        ///  integer to the writes it to the Value property of the
        /// XmlNode
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public override void Serialise(string name, ref int val)
        {
            XmlNode n = _node.Attributes.GetNamedItem(name);
            if (n == null)
                return;
            val = XmlConvert.ToInt32(n.Value);
        }

        public override void SerialiseEnum<T>(string name, ref T val)
        {
            XmlNode n = _node.Attributes.GetNamedItem(name);
            if (n == null)
                return;
            // Enums are stored as their integer value rather than their name, so renumbering enum
            // members changes what older files load as.
            val = (T)Enum.ToObject(typeof(T), XmlConvert.ToInt32(n.Value));
        }

        public override void Serialise(string name, ref double val)
        {
            XmlNode n = _node.Attributes.GetNamedItem(name);
            if (n == null)
                return;
            val = XmlConvert.ToDouble(n.Value);
        }

        public override void Serialise(string name, ref Nullable<double> val)
        {
            XmlNode n = _node.Attributes.GetNamedItem(name);
            if (n == null)
                return;
            // Nothing is written into val when the attribute is absent. When the attribute is
            // present, empty text loads as null and any other text is parsed as a double.
            val = n.Value == "" ? new Nullable<double>() : XmlConvert.ToDouble(n.Value);
        }

        /// <summary>
        /// Serialise a floating point number. If writing to xml this
        /// converts a float to the string representation
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public override void Serialise(string name, ref float val)
        {
            XmlNode n = _node.Attributes.GetNamedItem(name);
            if (n == null)
                return;
            val = XmlConvert.ToSingle(n.Value);
        }


        /// <summary>
        /// Serialise a boolean. If writing to xml this
        /// converts a boolean to the string representation
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public override void Serialise(string name, ref bool val)
        {
            XmlNode n = _node.Attributes.GetNamedItem(name);
            if (n == null)
                return;

            // XmlConvert accepts only "true", "false", "1" and "0". Convert.ToBoolean is tried
            // next so that "True" and "False" also load. Any other text still throws.
            try
            {
                val = XmlConvert.ToBoolean(n.Value);
            }
            catch
            {
                val = Convert.ToBoolean(n.Value);
            }
        }

        public override void Serialise(string name, ref Nullable<bool> val)
        {
            XmlNode n = _node.Attributes.GetNamedItem(name);
            if (n == null)
                return;
            // An empty attribute means the value was not set, so it loads as null instead of
            // failing to parse.
            if (n.Value == "")
                val = null;
            else
            {
                try
                {
                    val = XmlConvert.ToBoolean(n.Value);
                }
                catch
                {
                    val = Convert.ToBoolean(n.Value);
                }
            }
        }

        public override void Serialise(string name, ref DateTime val)
        {
            XmlNode n = _node.Attributes.GetNamedItem(name);
            if (n == null)
                return;
            
            // load from xml
            try
            {
                // The number stored is the DateTime.ToBinary form, which also carries the Kind, so
                // it is restored with FromBinary rather than as plain ticks.
                long ticks = XmlConvert.ToInt64(n.Value);
                val = DateTime.FromBinary(ticks);
            }
            catch (Exception)
            {
                // Any parse or range failure is reported as an IOException, so callers only need
                // to catch one exception type for bad files.
                throw new System.IO.IOException("Couldnt read datetime");
            }
        }



        /// <summary>
        /// Serialise a string collection
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        /// <remarks>The value should already be set up with its required
        /// comparer</remarks>
        public override void Serialise(string name, ref Collection<string> val)
        {
            // Collections live under a container element named with an added "s". For example,
            // name "Tag" is read from the child elements of "Tags".
            XmlNode n = _node.SelectSingleNode(name + "s");
            if (n == null)
    return;
            
            // Load it

            for (XmlNode cnode = n.FirstChild; cnode != null; cnode = cnode.NextSibling)
            {
                // Each child element's first child is taken as its text node, so an empty child
                // element has no text to read. Items are appended to val, which must already exist
                // and is not cleared first.
                val.Add(cnode.FirstChild.Value);
            }
    }

        /// <summary>
        /// Serialise an integer collection
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public override void Serialise(string name, ref Collection<int> val)
        {
            XmlNode n = _node.SelectSingleNode(name + "s");
            if (n == null)
                return;


            // Load it

            for (XmlNode cnode = n.FirstChild; cnode != null; cnode = cnode.NextSibling)
            {
                val.Add(XmlConvert.ToInt32(cnode.FirstChild.Value));
            }
        }

        /// <summary>
        /// Serialise a floating point number collection
        /// </summary>
        /// <param name="name">the name of the value</param>
        /// <param name="val">the value being serialised</param>
        public override void Serialise(string name, ref Collection<double> val)
        {
            XmlNode n = _node.SelectSingleNode(name + "s");
            if (n == null)
                return;


            // Load it

            for (XmlNode cnode = n.FirstChild; cnode != null; cnode = cnode.NextSibling)
            {
                val.Add(XmlConvert.ToDouble(cnode.FirstChild.Value));
            }
        }

        /// <summary>
        /// Serialise an item which supports IXmlSerialise as an element
        /// If read a new empty object is constructed
        /// </summary>
        /// <typeparam name="T">The type to serialise</typeparam>
        /// <param name="name">the name to serialise with</param>
        /// <param name="val">the value being serialised</param>
        public override void Serialise<T>(string name, ref T val, params object[] newargs)
        {
            XmlNode n = _node.SelectSingleNode(name);
            if (n == null)
                return;
            // An object the caller already built is filled in place. Only a null val gets a new
            // instance, created by passing newargs to the matching constructor.
            if (val == null)
            {
                val = (T)Activator.CreateInstance(typeof(T), newargs);
            }
            val.Serialise(new XmlWrapperReader(_doc, n, _delayLoad));
        }

        public override void Serialise(string name, ref System.Collections.Generic.List<float> val)
        {
            
              // Two layouts are accepted: a container element with one child per value, or a
              // single element named "name" whose text holds the values separated by single
              // spaces.
              XmlNode n = _node.SelectSingleNode(name + "s");
            
            
            
            if (n == null)
            {
               n = _node.SelectSingleNode(name);
                if (n == null)
                    return;
                // The text is split on single spaces. For example, "1 2.5 3" gives 1, 2.5 and 3.
                // The piece after the last space is always added, so the text must not end in a
                // space.
                string ss = n.FirstChild.Value;
                int i = 0;
                int j = ss.IndexOf(" ");
                while (j != -1)
                {
                    val.Add(XmlConvert.ToSingle(ss.Substring(i, j - i)));
                    i = j + 1;
                    j = ss.IndexOf(" ", i);
                }
                val.Add(XmlConvert.ToSingle(ss.Substring(i)));
                return;

            }


            

             // Load it

            for (XmlNode cnode = n.FirstChild; cnode != null; cnode = cnode.NextSibling)
             {
                 val.Add(XmlConvert.ToSingle(cnode.FirstChild.Value));
             }


            
        }

        public override void Serialise(string name, ref System.Collections.Generic.List<double> val)
        {

            System.Xml.XmlNode n = _node.SelectSingleNode(name + "s");



            if (n == null)
            {
                n = _node.SelectSingleNode(name);
                if (n == null)
                    return;
                string ss = n.FirstChild.Value;
                int i = 0;
                int j = ss.IndexOf(" ");
                while (j != -1)
                {
                    val.Add(XmlConvert.ToDouble(ss.Substring(i, j - i)));
                    i = j + 1;
                    j = ss.IndexOf(" ", i);
                }
                val.Add(XmlConvert.ToDouble(ss.Substring(i)));
                return;

            }




            // Load it

            for (XmlNode cnode = n.FirstChild; cnode != null; cnode = cnode.NextSibling)
            {
                val.Add(XmlConvert.ToDouble(cnode.FirstChild.Value));
            }

        }
        public override void SerialiseArray<T>(string name, ref T[] valOUT)
        {
            XmlNode n = _node.SelectSingleNode(name + "s");

            // Values are gathered into a list and converted to an array only once reading has
            // succeeded, so valOUT keeps its old array when neither element is present.
            System.Collections.Generic.List<T> val = null;

            if (n == null)
            {
                n = _node.SelectSingleNode(name);
                if (n == null)
                    return;

                if (val == null)
                    val = new System.Collections.Generic.List<T>();

                string ss = n.FirstChild.Value;
                int i = 0;
                int j = ss.IndexOf(" ");
                while (j != -1)
                {
                    // Convert.ChangeType uses the current culture, unlike the XmlConvert calls
                    // used elsewhere, so the decimal separator the file expects depends on
                    // culture.
                    val.Add((T)Convert.ChangeType(ss.Substring(i, j - i), typeof(T)));
                    i = j + 1;
                    j = ss.IndexOf(" ", i);
                }
                val.Add((T)Convert.ChangeType(ss.Substring(i), typeof(T)));
                valOUT = val.ToArray();
                return;

            }

            if (val == null)
                val = new System.Collections.Generic.List<T>();

            // Load it

            for (XmlNode cnode = n.FirstChild; cnode != null; cnode = cnode.NextSibling)
            {
                val.Add((T)Convert.ChangeType(cnode.FirstChild.Value, typeof(T)));
            }
            valOUT = val.ToArray();
        }

        /// <summary>
        /// Serialise a collection of elements which support IXmlSerialise
        /// If read a new empty object is constructed of the provided type
        /// </summary>
        /// <typeparam name="T">The type to serialise</typeparam>
        /// <param name="name">the name to serialise with</param>
        /// <param name="val">the value being serialised</param>
        public override void Serialise<T>(string name, ref System.Collections.ObjectModel.Collection<T> val, params object[] newargs)
        {
            // The collection is cleared before the element is looked up. If the element is
            // missing, a non-null collection is left empty and a null one stays null.
            if (val != null)
                val.Clear();

            XmlNode n = _node.SelectSingleNode(name + "s");
            if (n == null)
                return;
            XmlNode cnode = n.FirstChild;
            if (val == null)
                val = new System.Collections.ObjectModel.Collection<T>();
            
            // Load it

            while (cnode != null)
            {
                T newval = (T)Activator.CreateInstance(typeof(T), newargs);
                // The item is added before its own contents are read. Nested index references that
                // look up this collection during Serialise can then already see it at its final
                // position.
                val.Add(newval);
                newval.Serialise(new XmlWrapperReader(_doc, cnode, _delayLoad));
                cnode = cnode.NextSibling;
            }
            
        }


        /// <summary>
        /// Serialise a collection of elements which support IXmlSerialise
        /// If read a new empty object is constructed of the provided type
        /// </summary>
        /// <typeparam name="T">The type to serialise</typeparam>
        /// <param name="name">the name to serialise with</param>
        /// <param name="val">the value being serialised</param>
        public override void Serialise<T>(string name, ref System.Collections.Generic.List<T> val, params object[] newargs)
        {
            if (val != null)
                val.Clear();

            XmlNode n = _node.SelectSingleNode(name + "s");
            if (n == null)
                return;
            XmlNode cnode = n.FirstChild;
            if (val == null)
                val = new System.Collections.Generic.List<T>();
            
            // Load it

            while (cnode != null)
            {
                T newval = (T)Activator.CreateInstance(typeof(T), newargs);
                val.Add(newval);
                newval.Serialise(new XmlWrapperReader(_doc, cnode, _delayLoad));
                cnode = cnode.NextSibling;
            }
            
        }

       

        /// <summary>
        /// Serialise an item which supports IXmlSerialise as an element
        /// If write the type name is serialised as well
        /// If reading an empty value is constructed from the stored type name
        /// </summary>
        /// <typeparam name="T">The type to serialise</typeparam>
        /// <param name="name">the name to serialise with</param>
        /// <param name="val">the value being serialised</param>
        public override void SerialiseGeneric<T>(string name, ref T val, params object[] newargs)
        {
            // Unlike the plain Serialise, a missing element here is a hard error rather than
            // leaving val unchanged.
            XmlNode n = _node.SelectSingleNode(name);
            if (n == null)
            {
                throw new System.IO.IOException("Something went wrong reading file");
            }

            // The "__TYPE__" attribute names the concrete type to create, which lets a field typed
            // as a base class or interface load the right subclass.
            XmlNode typeNode = n.Attributes.GetNamedItem("__TYPE__");


            if (val == null)
            {
                // A type is resolved only when val is null. An existing val keeps its own type,
                // whatever type the file stores.
                System.Type t = ResolveStoredType<T>(typeNode.Value);
                if (t == null)
                {
                    throw new System.IO.IOException();
                }

                val = (T)Activator.CreateInstance(t, newargs);
                if (val == null)
                    throw new System.IO.IOException();
            }

            val.Serialise(new XmlWrapperReader(_doc, n, _delayLoad));
            
        }

        public override void SerialiseGeneric<T>(string name, ref System.Collections.ObjectModel.Collection<T> val, params object[] newargs)
        {
            

            if (val != null)
                val.Clear();
            
            XmlNode parent = _node.SelectSingleNode(name + "s");
            if (parent == null)
            {
                // If the container element is missing, this only passes when val was null. A
                // non-null collection would already have been cleared, and the check then throws.
                TasAssert(val == null);
                return;
            }
            XmlElement n = (XmlElement)parent.FirstChild;
            if (val == null)
                val = new Collection<T>();
            
            // Load it

            while (n!=null)
            {
                string s = n.GetAttribute("__TYPE__");

                T newval = (T)Activator.CreateInstance(ResolveStoredType<T>(s), newargs);
                val.Add(newval);
                newval.Serialise(new XmlWrapperReader(_doc, n, _delayLoad));
                n = (XmlElement)n.NextSibling;
            }

        }


        public override void SerialiseGeneric<T>(string name, ref System.Collections.Generic.List<T> val, params object[] newargs)
        {
            

            // Unlike the Collection overload, val is always non-null afterwards, even when the
            // container element is missing.
            if (val != null)
                val.Clear();
            else
                val = new System.Collections.Generic.List<T>();

            XmlNode parent = _node.SelectSingleNode(name + "s");
            if (parent == null) {
                // for legacy file compatibility
                return;
            }
        
            // The cast to XmlElement means every child of the container must be an element. A
            // comment or whitespace node here would throw an InvalidCastException.
            for (XmlElement n = (XmlElement)parent.FirstChild; n != null; n = (XmlElement)n.NextSibling)
            {
                // load type name and the object
                string typeName = n.GetAttribute("__TYPE__");

                T newval = (T)Activator.CreateInstance(ResolveStoredType<T>(typeName), newargs);
                val.Add(newval);
                newval.Serialise(new XmlWrapperReader(_doc, n, _delayLoad));
                
            }

        }



        /// <summary>
        /// A single reference is stored as an index into list, and -1 means null. If list has not
        /// been loaded yet, the lookup is queued and g is called later from Finalise.
        /// </summary>
        public override void SerialiseIndex<T>(string name, System.Collections.ObjectModel.Collection<T> list, ref T val, Action<T> g)
        {
            XmlNode typeNode = _node.Attributes.GetNamedItem(name);
            if (typeNode == null)
                return;
         
            if (XmlConvert.ToInt32(typeNode.Value) == -1)
            {
                TasAssert(val == null);
                // For -1, an embedded copy written under "name__Back" is loaded if present. Any
                // error while reading it is swallowed, so val then keeps whatever that read left
                // in it.
                if (_node.SelectSingleNode(name + "__Back") != null)
                {
                    try
                    {
                        Serialise(name + "__Back", ref val, new object());
                    }
                    catch
                    {

                    }
                }
                return;
            }
            // An empty list is taken to mean "not yet loaded". A reference into a list that really
            // is empty is therefore queued and is never resolved.
            if (list.Count == 0)
            {
                int p = XmlConvert.ToInt32(typeNode.Value);
                XmlWrapperDelayLoad<T> dl = new XmlWrapperDelayLoad<T>();
                dl.index = p;
                dl.list = list;
                dl.g = g;
                _delayLoad.Add(dl);
                return;
            }
            int i = XmlConvert.ToInt32(typeNode.Value);
            // An index outside the loaded list makes the file invalid, and it is reported as an
            // IOException.
            TasAssert(i >= 0 && i < list.Count);
            val = list[i];
        }

        public override void SerialiseIndex<T>(string name, System.Collections.ObjectModel.Collection<T> list, ref System.Collections.ObjectModel.Collection<T> val)
        {
            // The target must start empty, because resolved items are appended to it rather than
            // replacing it.
            TasAssert(val.Count == 0);

            XmlNode n = _node.SelectSingleNode(name + "s");
            if (n == null)
            {
                TasAssert(val.Count == 0);
                return;
            }
            // Each queued entry appends when it resolves. Finalise runs the queued entries in
            // order, so val keeps the file order as long as all of them resolve in the same pass.
            if (list.Count == 0)
            {
                for (XmlNode cnode = n.FirstChild; cnode != null;cnode = cnode.NextSibling)
                {

                    // Each child element carries its position in list in an "Index" attribute, and
                    // a child without that attribute throws a NullReferenceException.
                    int p = XmlConvert.ToInt32(cnode.Attributes["Index"].Value);
                    XmlWrapperDelayLoadList<T> dl = new XmlWrapperDelayLoadList<T>();
                    dl.index = p;
                    dl.list = list;
                    dl.val = val;
                    _delayLoad.Add(dl);
                }
                return;
            }
            for (XmlNode cnode = n.FirstChild; cnode != null; cnode = cnode.NextSibling)
            {
                int i = XmlConvert.ToInt32(cnode.Attributes["Index"].Value);
                TasAssert(i >= 0 && i < list.Count);                
                val.Add(list[i]);
            }
        }

        public override void SerialiseIndex<T>(string name, ref System.Collections.Generic.Dictionary<string, T> dict, params object[] newargs)
        {
            if (dict != null)
                dict.Clear();
            else
                dict = new System.Collections.Generic.Dictionary<string, T>();

            XmlNode parent = _node.SelectSingleNode(name + "s");
            if (parent == null) {
                // for legacy file compatibility
                return;
            }
            
            for (XmlElement n = (XmlElement)parent.FirstChild; n != null; n = (XmlElement)n.NextSibling)
            {
                // load type name and the object
                string typeName = n.GetAttribute("__TYPE__");


                string id = n.GetAttribute("KEY");
                

            
                T newval = (T)Activator.CreateInstance(ResolveStoredType<T>(typeName), newargs);
                // The object is added under its key before its contents are read, matching the
                // collection readers. A repeated KEY makes the file invalid.
                if (!dict.ContainsKey(id))
                    dict.Add(id, newval);
                else
                    throw new System.IO.IOException("Dictionary already has this key. This shouldnt be.");
                newval.Serialise(new XmlWrapperReader(_doc, n, _delayLoad));
                
            }
        }

        public override void SerialiseIndex<TKey, TVal>(string name, ref System.Collections.Generic.Dictionary<TKey, TVal> dict, params object[] newargs)
        {
            if (dict != null)
                dict.Clear();
           else
                dict = new System.Collections.Generic.Dictionary<TKey, TVal>();

            XmlNode n = _node.SelectSingleNode(name + "s");
            if (n == null)
                return;

            for (XmlElement cnode = (XmlElement)n.FirstChild; cnode != null; cnode = (XmlElement)cnode.NextSibling)
            {
                string s = cnode.GetAttribute("__TYPE__");
                

                string id = cnode.GetAttribute("KEY");

                TVal newval = (TVal)Activator.CreateInstance(ResolveStoredType<TVal>(s), newargs);
                
                // The key is read as an integer and turned into an enum value, so TKey is expected
                // to be an enum. Any other struct key fails inside Enum.ToObject.
                TKey key = (TKey)Enum.ToObject(typeof(TKey), XmlConvert.ToInt32(id));
                if (!dict.ContainsKey(key))
                    dict.Add(key, newval);
                else
                    throw new System.IO.IOException("Dictionary already has this key. This shouldnt be.");
                
                newval.Serialise(new XmlWrapperReader(_doc, cnode, _delayLoad));
            }
           
        }




        /// <summary>
        /// Resolves queued references after the lists they point into have loaded. Each pass runs
        /// every entry and keeps the ones that returned false, and the loop repeats until none are
        /// left. A pass that resolves nothing is reported as an IOException.
        /// </summary>
        public void Finalise()
        {
            while (_delayLoad.Count > 0)
            {
                List<XmlWrapperDelayLoadBase> toKeep = new List<XmlWrapperDelayLoadBase>();
                foreach (XmlWrapperDelayLoadBase dl in _delayLoad)
                {
                    if (!dl.DoIt())
                        toKeep.Add(dl);
                }
                TasAssert(toKeep.Count < _delayLoad.Count);
                _delayLoad = toKeep;
            }

        }


        /// <summary>
        /// A broken file rule is turned into an IOException, so callers see one error type for a
        /// malformed file.
        /// </summary>
        private void TasAssert(bool condition)
        {
            if (!condition)
                throw new System.IO.IOException();
        }

        /// <summary>
        /// Loads the stored type by name. The name must be one Type.GetType can find, normally
        /// assembly-qualified for types outside this assembly and mscorlib. The type must also be
        /// assignable to T, otherwise an IOException is thrown instead of creating an unrelated
        /// type named in the file.
        /// </summary>
        private static System.Type ResolveStoredType<T>(string typeName)
        {
            System.Type t = System.Type.GetType(typeName);
            if (t == null || !typeof(T).IsAssignableFrom(t))
                throw new System.IO.IOException();
            return t;
        }


    }
}
