// Stand-in for the client's UI API (SAPbouiCOM): the property store shared by the stand-in's
// forms, items and item specifics. It is what GetAsXML writes and what AddEx(XmlData) reads back.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Xml.Linq;

namespace SAPbouiCOM
{
    public abstract class Bag
    {
        private readonly Dictionary<string, object> _values = new Dictionary<string, object>();

        protected T G<T>(T fallback, [CallerMemberName] string name = null) =>
            _values.TryGetValue(name, out var v) ? (T)v : fallback;

        protected void S(object value, [CallerMemberName] string name = null) => _values[name] = value;

        internal virtual void WriteXml(XElement e)
        {
            foreach (var kv in _values)
                e.Add(new XElement("p", new XAttribute("n", kv.Key), Convert.ToString(kv.Value, CultureInfo.InvariantCulture)));
        }

        /// <summary>Values go straight into the store, by the type of the property they back.</summary>
        internal virtual void ReadXml(XElement e)
        {
            foreach (var p in e.Elements("p"))
            {
                var name = (string)p.Attribute("n");
                var type = GetType().GetProperty(name, BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance).PropertyType;
                _values[name] = type.IsEnum ? Enum.Parse(type, p.Value) : Convert.ChangeType(p.Value, type, CultureInfo.InvariantCulture);
            }
        }
    }
}
