// Stand-in for the SharpSerializer library: the settings types that the callers and the fragments in 003/004 use
// (SharpSerializerXmlSettings.AdvancedSettings.RootName, PropertiesToIgnore.Add).
using System;
using System.Collections.Generic;
using Polenter.Serialization.Core;

namespace Polenter.Serialization
{
    public abstract class SharpSerializerSettings<T> where T : AdvancedSharpSerializerSettings, new()
    {
        private T _advancedSettings;

        public T AdvancedSettings
        {
            get
            {
                if (_advancedSettings == null) _advancedSettings = new T();
                return _advancedSettings;
            }
            set { _advancedSettings = value; }
        }
    }

    public sealed class SharpSerializerXmlSettings : SharpSerializerSettings<AdvancedSharpSerializerXmlSettings>
    {
    }
}

namespace Polenter.Serialization.Advanced
{
    /// <summary>Properties (type, name) that are not serialized; a type also covers its subclasses.</summary>
    public sealed class PropertiesToIgnore
    {
        private readonly List<KeyValuePair<Type, string>> _items = new List<KeyValuePair<Type, string>>();

        public void Add(Type type, string propertyName)
        {
            _items.Add(new KeyValuePair<Type, string>(type, propertyName));
        }

        public bool Contains(Type type, string propertyName)
        {
            return _items.Exists(i => i.Value == propertyName && i.Key.IsAssignableFrom(type));
        }
    }
}

namespace Polenter.Serialization.Core
{
    /// <summary>A serialized property: its name and the type of its value.</summary>
    public class Property
    {
        public Property(string name, Type type)
        {
            Name = name;
            Type = type;
        }

        public string Name { get; set; }
        public Type Type { get; set; }
    }

    public class CreatingInstanceException : Exception
    {
        public CreatingInstanceException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
