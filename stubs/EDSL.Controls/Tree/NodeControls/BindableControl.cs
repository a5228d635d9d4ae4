// Replacement for the maker's controls library (EDSL.Controls): Tree.NodeControls.BindableControl, a node control bound to a property of the model node by name.
using System;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;

namespace EDSL.Controls.Tree.NodeControls
{
    public abstract class BindableControl : NodeControl
    {
        /// <summary>The name of the model node's property the control shows.</summary>
        public string DataPropertyName { get; set; } = "";

        public bool IncrementalSearchEnabled { get; set; }

        private PropertyInfo GetProperty(object tag)
        {
            if (tag == null || string.IsNullOrEmpty(DataPropertyName)) return null;
            return tag.GetType().GetProperty(DataPropertyName, BindingFlags.Public | BindingFlags.Instance | BindingFlags.FlattenHierarchy | BindingFlags.IgnoreCase);
        }

        /// <summary>The bound property's (or public field's) value on the row's model node (Nothing when the node has no such member).</summary>
        public virtual object GetValue(TreeNodeAdv node)
        {
            var p = GetProperty(node?.Tag);
            if (p == null && node?.Tag != null && !string.IsNullOrEmpty(DataPropertyName))
                return node.Tag.GetType().GetField(DataPropertyName, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase)?.GetValue(node.Tag);
            return p != null && p.CanRead && p.GetIndexParameters().Length == 0 ? p.GetValue(node.Tag, null) : null;
        }

        /// <summary>Writes <paramref name="value"/> into the bound property, converted to its type.</summary>
        public virtual void SetValue(TreeNodeAdv node, object value)
        {
            var p = GetProperty(node?.Tag);
            if (p == null || !p.CanWrite) return;
            p.SetValue(node.Tag, ConvertTo(value, p.PropertyType), null);
            node.Tree?.Invalidate();
        }

        /// <summary>The type of the bound property on the row's node, or Nothing.</summary>
        protected Type GetPropertyType(TreeNodeAdv node)
        {
            return GetProperty(node?.Tag)?.PropertyType;
        }

        internal static object ConvertTo(object value, Type type)
        {
            if (value == null) return null;
            if (type.IsInstanceOfType(value)) return value;
            var target = Nullable.GetUnderlyingType(type) ?? type;
            string s = value as string;
            if (s != null && s.Length == 0 && target != typeof(string))
                return target.IsValueType && Nullable.GetUnderlyingType(type) == null ? Activator.CreateInstance(target) : null;
            if (target.IsEnum) return s != null ? Enum.Parse(target, s, true) : Enum.ToObject(target, value);
            if (target == typeof(string)) return value.ToString();
            var conv = TypeDescriptor.GetConverter(target);
            if (s != null && conv.CanConvertFrom(typeof(string))) return conv.ConvertFrom(null, CultureInfo.CurrentCulture, s);
            return Convert.ChangeType(value, target, CultureInfo.CurrentCulture);
        }
    }
}
