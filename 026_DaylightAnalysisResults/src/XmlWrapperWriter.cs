/*
 * Writes an object graph into an XmlDocument by appending to one current node. Scalars become
 * attributes formatted with XmlConvert, while collections become a wrapper element named name plus
 * "s" with one child element per item. Lists and arrays of exactly 8760 items are instead packed
 * into one element as space-separated text. Nested objects get a new child element and their own
 * writer, and the generic and dictionary forms also record the runtime type in a __TYPE__
 * attribute and the key in KEY. Most overloads write nothing at all for a null value.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace DaylightAnalysisResults
{
	public class XmlWrapperWriter : XmlWrapper
	{
		/// <summary>
		/// _node receives every attribute and child that is written, and _doc creates them, so
		/// _node must belong to _doc for Append and AppendChild to accept the new nodes.
		/// </summary>
		public XmlNode _node;
		public XmlDocument _doc;

		public XmlWrapperWriter(XmlDocument d, XmlNode n)
		{
			_node = n;
			_doc = d;
		}



		public override WRType Type
		{
			get
			{
				return WRType.Write;
			}
		}

		/// <summary>
		/// A null string adds no attribute at all, so a missing attribute marks null and an empty
		/// string is still written.
		/// </summary>
		public override void Serialise(string name, ref string val)
		{
			if (val == null)
			{
				return;
			}

			XmlAttribute a = _doc.CreateAttribute(name);
			a.Value = val;
			_node.Attributes.Append(a);
		}

		public override void Serialise(string name, ref int val)
		{
			XmlAttribute a = _doc.CreateAttribute(name);
			a.Value = XmlConvert.ToString(val);
			_node.Attributes.Append(a);
		}

		/// <summary>
		/// The enum is stored as its integer value, for example a member with value 3 is written as
		/// "3". An enum whose value does not fit in an int makes Convert.ToInt32 throw.
		/// </summary>
		public override void SerialiseEnum<T>(string name, ref T val)
		{
			if (!typeof(T).IsEnum)
			{
				throw new ArgumentException("Required Enum, got " + typeof(T).ToString());
			}

			XmlAttribute a = _doc.CreateAttribute(name);
			int v = Convert.ToInt32(val);
			a.Value = XmlConvert.ToString(v);
			_node.Attributes.Append(a);
		}

		public override void Serialise(string name, ref double val)
		{
			XmlAttribute a = _doc.CreateAttribute(name);
			a.Value = XmlConvert.ToString(val);
			_node.Attributes.Append(a);
		}

		/// <summary>
		/// Unlike the string overload, a null value here still appends the attribute, with its
		/// Value set to null.
		/// </summary>
		public override void Serialise(string name, ref double? val)
		{
			XmlAttribute a = _doc.CreateAttribute(name);
			if (val != null)
			{
				a.Value = XmlConvert.ToString(val.Value);
			}
			else
			{
				a.Value = null;
			}

			_node.Attributes.Append(a);
		}

		public override void Serialise(string name, ref float val)
		{
			XmlAttribute a = _doc.CreateAttribute(name);
			a.Value = XmlConvert.ToString(val);
			_node.Attributes.Append(a);
		}

		public override void Serialise(string name, ref bool val)
		{
			XmlAttribute a = _doc.CreateAttribute(name);
			a.Value = XmlConvert.ToString(val);
			_node.Attributes.Append(a);
		}

		public override void Serialise(string name, ref bool? val)
		{
			XmlAttribute a = _doc.CreateAttribute(name);
			if (val != null)
			{
				a.Value = XmlConvert.ToString((bool)val);
			}
			else
			{
				a.Value = null;
			}
			_node.Attributes.Append(a);
		}

		/// <summary>
		/// The date is stored as the long from ToBinary, which keeps its Kind and can be turned
		/// back with DateTime.FromBinary.
		/// </summary>
		public override void Serialise(string name, ref DateTime val)
		{
			XmlAttribute a = _doc.CreateAttribute(name);
			a.Value = XmlConvert.ToString(val.ToBinary());
			_node.Attributes.Append(a);
		}

		/// <summary>
		/// Example: name "Item" with {"a","b"} produces
		/// &lt;Items&gt;&lt;Item&gt;a&lt;/Item&gt;&lt;Item&gt;b&lt;/Item&gt;&lt;/Items&gt;.
		/// </summary>
		public override void Serialise(string name, ref Collection<string> val)
		{
			if (val == null)
			{
				return;
			}

			XmlElement e = _doc.CreateElement(name + "s");
			_node.AppendChild(e);
			foreach (string v in val)
			{
				XmlElement ch = _doc.CreateElement(name);
				e.AppendChild(ch);
				ch.AppendChild(_doc.CreateTextNode(v));
			}
		}

		public override void Serialise(string name, ref Collection<int> val)
		{
			if (val == null)
			{
				return;
			}
			XmlElement e = _doc.CreateElement(name + "s");
			_node.AppendChild(e);
			foreach (int v in val)
			{
				XmlElement ch = _doc.CreateElement(name);
				e.AppendChild(ch);
				ch.AppendChild(_doc.CreateTextNode(XmlConvert.ToString(v)));
			}
		}

		public override void Serialise(string name, ref Collection<double> val)
		{
			if (val == null)
			{
				return;
			}

			XmlElement e = _doc.CreateElement(name + "s");
			_node.AppendChild(e);
			foreach (double v in val)
			{
				XmlElement ch = _doc.CreateElement(name);
				e.AppendChild(ch);
				ch.AppendChild(_doc.CreateTextNode(XmlConvert.ToString(v)));
			}
		}

		public override void Serialise(string name, ref List<float> val)
		{
			if (val == null)
			{
				return;
			}
			// Exactly 8760 values go into one element named name, not name plus "s", as text such
			// as "1.5 2". ToString(0, Length - 1) cuts off the trailing space left by the last
			// AppendFormat.
			if (val.Count == 8760)
			{
				System.Text.StringBuilder sb = new System.Text.StringBuilder();
				foreach (float v in val)
				{
					sb.AppendFormat("{0} ", XmlConvert.ToString(v));
				}
				XmlElement ch = _doc.CreateElement(name);
				_node.AppendChild(ch);
				ch.AppendChild(_doc.CreateTextNode(sb.ToString(0, sb.Length - 1)));
			}
			else
			{
				XmlElement e = _doc.CreateElement(name + "s");
				_node.AppendChild(e);
				foreach (float v in val)
				{
					XmlElement ch = _doc.CreateElement(name);
					e.AppendChild(ch);
					ch.AppendChild(_doc.CreateTextNode(XmlConvert.ToString(v)));
				}
			}
		}

		public override void Serialise(string name, ref List<double> val)
		{
			if (val == null)
			{
				return;
			}
			if (val.Count == 8760)
			{
				System.Text.StringBuilder sb = new System.Text.StringBuilder();
				foreach (double v in val)
				{
					sb.AppendFormat("{0} ", XmlConvert.ToString(v));
				}
				XmlElement ch = _doc.CreateElement(name);
				_node.AppendChild(ch);
				ch.AppendChild(_doc.CreateTextNode(sb.ToString(0, sb.Length - 1)));
			}
			else
			{

				XmlElement e = _doc.CreateElement(name + "s");
				_node.AppendChild(e);
				foreach (double v in val)
				{
					XmlElement ch = _doc.CreateElement(name);
					e.AppendChild(ch);
					ch.AppendChild(_doc.CreateTextNode(XmlConvert.ToString(v)));
				}
			}
		}

		/// <summary>
		/// Items are formatted with their own ToString rather than XmlConvert, so for numbers the
		/// text follows the current culture.
		/// </summary>
		public override void SerialiseArray<T>(string name, ref T[] val)
		{
			if (val == null)
			{
				return;
			}
			if (val.Length == 8760)
			{
				System.Text.StringBuilder sb = new System.Text.StringBuilder();
				foreach (var v in val)
				{
					sb.AppendFormat("{0} ", v.ToString());
				}
				XmlElement ch = _doc.CreateElement(name);
				_node.AppendChild(ch);
				ch.AppendChild(_doc.CreateTextNode(sb.ToString(0, sb.Length - 1)));
			}
			else
			{
				XmlElement e = _doc.CreateElement(name + "s");
				_node.AppendChild(e);
				foreach (var v in val)
				{
					XmlElement ch = _doc.CreateElement(name);
					e.AppendChild(ch);
					ch.AppendChild(_doc.CreateTextNode(v.ToString()));
				}
			}
		}

		public override void Serialise<T>(string name, ref T val, params object[] newargs)
		{
			if (val == null)
			{
				return;
			}

			// The child element is attached before the object writes into it. The cast to
			// IXMLSerialise throws if the value does not implement it.
			XmlWrapperWriter w = new XmlWrapperWriter(_doc, _doc.CreateElement(name));
			_node.AppendChild(w._node);
			((IXMLSerialise)val).Serialise(w);
		}

		public override void Serialise<T>(string name, ref Collection<T> val, params object[] newargs)
		{
			if (val == null)
			{
				return;
			}
			XmlElement e = _doc.CreateElement(name + "s");
			_node.AppendChild(e);
			foreach (T a in val)
			{
				XmlWrapperWriter w = new XmlWrapperWriter(_doc, _doc.CreateElement(name));
				e.AppendChild(w._node);
				((IXMLSerialise)a).Serialise(w);
			}
		}

		public override void Serialise<T>(string name, ref List<T> val, params object[] newargs)
		{
			if (val == null)
			{
				return;
			}
			XmlElement e = _doc.CreateElement(name + "s");
			_node.AppendChild(e);
			foreach (T a in val)
			{
				XmlWrapperWriter w = new XmlWrapperWriter(_doc, _doc.CreateElement(name));
				e.AppendChild(w._node);
				a.Serialise(w);
			}
		}

		/// <summary>
		/// __TYPE__ holds the runtime type's full name, not T, so a reader can tell which derived
		/// type to create.
		/// </summary>
		public override void SerialiseGeneric<T>(string name, ref T val, params object[] newargs)
		{
			if (val == null)
			{
				return;
			}

			XmlWrapperWriter w = new XmlWrapperWriter(_doc, _doc.CreateElement(name));
			_node.AppendChild(w._node);
			XmlAttribute a = _doc.CreateAttribute("__TYPE__");
			string v = val.GetType().FullName;
			a.Value = v;
			w._node.Attributes.Append(a);
			val.Serialise(w);
		}

		public override void SerialiseGeneric<T>(string name, ref Collection<T> val, params object[] newargs)
		{
			if (val == null)
			{
				return;
			}

			XmlElement e = _doc.CreateElement(name + "s");
			_node.AppendChild(e);
			foreach (T a in val)
			{
				XmlWrapperWriter w = new XmlWrapperWriter(_doc, _doc.CreateElement(name));
				e.AppendChild(w._node);
				string v = a.GetType().FullName;
				XmlAttribute ta = _doc.CreateAttribute("__TYPE__");
				ta.Value = v;
				w._node.Attributes.Append(ta);
				a.Serialise(w);
			}
		}

		public override void SerialiseGeneric<T>(string name, ref List<T> val, params object[] newargs)
		{
			if (val == null)
			{
				return;
			}
			XmlElement e = _doc.CreateElement(name + "s");
			_node.AppendChild(e);
			foreach (T a in val)
			{
				XmlWrapperWriter w = new XmlWrapperWriter(_doc, _doc.CreateElement(name));
				e.AppendChild(w._node);
				string v = a.GetType().FullName;
				XmlAttribute ta = _doc.CreateAttribute("__TYPE__");
				ta.Value = v;
				w._node.Attributes.Append(ta);
				a.Serialise(w);
			}
		}

		/// <summary>
		/// Writes the position of val within list, for example "2" for the third item, and throws
		/// when the item is absent.
		/// </summary>
		public override void SerialiseIndex<T>(string name, Collection<T> list, ref T val, Action<T> v)
		{
			if (val == null)
			{
				return;
			}

			XmlAttribute a = _doc.CreateAttribute(name);
			int i = list.IndexOf(val);
			if (i == -1 && val != null)
			{
				throw new InvalidOperationException("The referenced item is not contained in the list.");
			}

			a.Value = XmlConvert.ToString(i);
			_node.Attributes.Append(a);
		}

		/// <summary>
		/// Each item gets its own element with an Index attribute; an item not found in list is
		/// written with index -1 instead of throwing.
		/// </summary>
		public override void SerialiseIndex<T>(string name, Collection<T> list, ref Collection<T> val)
		{
			if (val == null)
			{
				return;
			}
			XmlElement e = _doc.CreateElement(name + "s");
			_node.AppendChild(e);
			foreach (T a in val)
			{
				XmlElement ts = _doc.CreateElement(name);
				XmlAttribute ta = _doc.CreateAttribute("Index");
				ts.Attributes.Append(ta);
				e.AppendChild(ts);
				int i = list.IndexOf(a);
				ta.Value = XmlConvert.ToString(i);
			}
		}

		/// <summary>
		/// Entries with a null value are skipped entirely, so their keys are not written.
		/// </summary>
		public override void SerialiseIndex<T>(string name, ref Dictionary<string, T> val, params object[] newargs)
		{
			if (val == null)
			{
				return;
			}
			XmlElement e = _doc.CreateElement(name + "s");
			_node.AppendChild(e);
			foreach (KeyValuePair<string, T> a in val)
			{
				if (a.Value == null)
				{
					continue;
				}
				XmlWrapperWriter w = new XmlWrapperWriter(_doc, _doc.CreateElement(name));
				e.AppendChild(w._node);
				string v = a.Value.GetType().FullName;
				XmlAttribute ta = _doc.CreateAttribute("__TYPE__");
				ta.Value = v;
				w._node.Attributes.Append(ta);
				XmlAttribute t = _doc.CreateAttribute("KEY");
				t.Value = a.Key;
				w._node.Attributes.Append(t);
				a.Value.Serialise(w);
			}
		}

		/// <summary>
		/// Keys are written through Convert.ToInt32, so they must convert to int. For example, an
		/// enum key with value 4 becomes KEY="4", and a key that cannot convert throws.
		/// </summary>
		public override void SerialiseIndex<TKey, TVal>(string name, ref Dictionary<TKey, TVal> dic, params object[] newargs)
		{
			if (dic == null)
			{
				return;
			}

			XmlElement e = _doc.CreateElement(name + "s");
			_node.AppendChild(e);
			foreach (KeyValuePair<TKey, TVal> a in dic)
			{
				if (a.Value != null)
				{
					XmlWrapperWriter w = new XmlWrapperWriter(_doc, _doc.CreateElement(name));
					e.AppendChild(w._node);
					string v = a.Value.GetType().FullName;
					XmlAttribute ta = _doc.CreateAttribute("__TYPE__");
					ta.Value = v;
					w._node.Attributes.Append(ta);
					XmlAttribute t = _doc.CreateAttribute("KEY");
					t.Value = XmlConvert.ToString(Convert.ToInt32(a.Key));
					w._node.Attributes.Append(t);
					a.Value.Serialise(w);
				}
			}
		}
	}
}
