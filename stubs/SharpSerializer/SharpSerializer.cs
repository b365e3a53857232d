// Stand-in for the SharpSerializer library (Polenter.Serialization.SharpSerializer), written from its callers:
// Serialize(object, Stream) writes the public read/write properties of an object tree as XML, Deserialize(Stream)
// builds the objects again. The root element carries name = AdvancedSettings.RootName, as XMLDocumentSerializer
// looks objects up by //*[@name='...'].
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using Polenter.Serialization.Advanced;
using Polenter.Serialization.Advanced.Serializing;
using Polenter.Serialization.Advanced.Xml;
using Polenter.Serialization.Core;

namespace Polenter.Serialization
{
    public sealed class SharpSerializer
    {
        private readonly SharpSerializerXmlSettings _settings;

        public SharpSerializer() : this(new SharpSerializerXmlSettings())
        {
        }

        public SharpSerializer(SharpSerializerXmlSettings settings)
        {
            _settings = settings;
            PropertyProvider = new PropertyProvider(settings.AdvancedSettings);
        }

        public PropertyProvider PropertyProvider { get; set; }

        private ITypeNameConverter TypeNames
        {
            get { return _settings.AdvancedSettings.TypeNameConverter ?? DefaultConverter.Instance; }
        }

        private ISimpleValueConverter Values
        {
            get { return _settings.AdvancedSettings.SimpleValueConverter ?? DefaultConverter.Instance; }
        }

        public void Serialize(object data, Stream stream)
        {
            var writerSettings = new XmlWriterSettings { Encoding = new UTF8Encoding(false), Indent = true, OmitXmlDeclaration = true, CloseOutput = false };
            using (XmlWriter writer = XmlWriter.Create(stream, writerSettings))
            {
                Write(writer, _settings.AdvancedSettings.RootName, data, typeof(object));
            }
        }

        public object Deserialize(Stream stream)
        {
            return Read(XElement.Load(stream), typeof(object), null);
        }

        /// <summary>
        /// Every value is written out in full each time it is met, while SharpSerializer writes an
        /// object that is referenced again only once and refers back to it, so here a shared object
        /// comes back as separate copies.
        /// </summary>
        private void Write(XmlWriter writer, string name, object value, Type expectedType)
        {
            if (value == null)
            {
                writer.WriteStartElement(PropertyArt.Null.ToString());
                if (name != null) writer.WriteAttributeString("name", name);
                writer.WriteEndElement();
                return;
            }
            Type type = value.GetType();
            PropertyArt art = GetArt(type);
            writer.WriteStartElement(art.ToString());
            if (name != null) writer.WriteAttributeString("name", name);
            if (type != expectedType) writer.WriteAttributeString("type", TypeNames.ConvertToTypeName(type));
            switch (art)
            {
                case PropertyArt.Simple:
                    writer.WriteAttributeString("value", Values.ConvertToString(value));
                    break;
                case PropertyArt.Dictionary:
                    Type[] kv = GetDictionaryTypes(type);
                    writer.WriteStartElement("Items");
                    foreach (DictionaryEntry entry in (IDictionary)value)
                    {
                        writer.WriteStartElement("Item");
                        Write(writer, null, entry.Key, kv[0]);
                        Write(writer, null, entry.Value, kv[1]);
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                    break;
                case PropertyArt.SingleDimensionalArray:
                case PropertyArt.Collection:
                    Type itemType = GetItemType(type);
                    writer.WriteStartElement("Items");
                    foreach (object item in (IEnumerable)value)
                    {
                        Write(writer, null, item, itemType);
                    }
                    writer.WriteEndElement();
                    break;
                // A multi-dimensional array also lands here and is written as its public
                // properties, whereas SharpSerializer writes the array's dimensions and items.
                default:
                    writer.WriteStartElement("Properties");
                    foreach (PropertyInfo property in PropertyProvider.GetProperties(type))
                    {
                        Write(writer, property.Name, property.GetValue(value, null), property.PropertyType);
                    }
                    writer.WriteEndElement();
                    break;
            }
            writer.WriteEndElement();
        }

        private object Read(XElement element, Type expectedType, object existing)
        {
            XAttribute typeAttribute = element.Attribute("type");
            Type type = typeAttribute != null ? TypeNames.ConvertToType(typeAttribute.Value) : expectedType;
            PropertyArt art = (PropertyArt)Enum.Parse(typeof(PropertyArt), element.Name.LocalName);
            IEnumerable<XElement> items = element.Elements("Items").Elements();
            switch (art)
            {
                case PropertyArt.Null:
                    return null;
                case PropertyArt.Simple:
                    return Values.ConvertFromString((string)element.Attribute("value"), type);
                case PropertyArt.Dictionary:
                    Type[] kv = GetDictionaryTypes(type);
                    var dictionary = (IDictionary)(existing ?? Tools.CreateInstance(type));
                    dictionary.Clear();
                    foreach (XElement item in items)
                    {
                        XElement[] pair = item.Elements().ToArray();
                        dictionary.Add(Read(pair[0], kv[0], null), Read(pair[1], kv[1], null));
                    }
                    return dictionary;
                case PropertyArt.SingleDimensionalArray:
                    Type elementType = type.GetElementType();
                    object[] values = items.Select(i => Read(i, elementType, null)).ToArray();
                    Array array = Array.CreateInstance(elementType, values.Length);
                    for (int i = 0; i < values.Length; i++) array.SetValue(values[i], i);
                    return array;
                case PropertyArt.Collection:
                    Type itemType = GetItemType(type);
                    object collection = existing ?? Tools.CreateInstance(type);
                    var list = collection as IList;
                    MethodInfo add = list == null ? type.GetMethod("Add", new[] { itemType }) : null;
                    if (list != null) list.Clear();
                    foreach (XElement item in items)
                    {
                        object value = Read(item, itemType, null);
                        if (list != null) list.Add(value); else add.Invoke(collection, new[] { value });
                    }
                    return collection;
                default:
                    object instance = existing ?? Tools.CreateInstance(type);
                    IList<PropertyInfo> properties = PropertyProvider.GetProperties(instance.GetType());
                    foreach (XElement child in element.Elements("Properties").Elements())
                    {
                        PropertyInfo property = properties.FirstOrDefault(p => p.Name == (string)child.Attribute("name"));
                        if (property == null) continue;
                        if (property.GetSetMethod() != null)
                        {
                            property.SetValue(instance, Read(child, property.PropertyType, null), null);
                        }
                        else
                        {
                            Read(child, property.PropertyType, property.GetValue(instance, null));
                        }
                    }
                    return instance;
            }
        }

        private static PropertyArt GetArt(Type type)
        {
            if (Tools.IsSimple(type)) return PropertyArt.Simple;
            if (Tools.IsDictionary(type)) return PropertyArt.Dictionary;
            if (Tools.IsArray(type)) return type.GetArrayRank() == 1 ? PropertyArt.SingleDimensionalArray : PropertyArt.MultiDimensionalArray;
            if (Tools.IsCollection(type) || Tools.IsEnumerable(type) && type.GetMethod("Add") != null) return PropertyArt.Collection;
            return PropertyArt.Complex;
        }

        private static Type GetItemType(Type type)
        {
            if (type.IsArray) return type.GetElementType();
            Type enumerable = type.GetInterfaces().Concat(new[] { type })
                .FirstOrDefault(i => i.IsGenericType && i.GetGenericTypeDefinition() == typeof(IEnumerable<>));
            return enumerable != null ? enumerable.GetGenericArguments()[0] : typeof(object);
        }

        private static Type[] GetDictionaryTypes(Type type)
        {
            Type dictionary = type.GetInterfaces().Concat(new[] { type })
                .FirstOrDefault(i => i.IsGenericType && i.GetGenericTypeDefinition() == typeof(IDictionary<,>));
            return dictionary != null ? dictionary.GetGenericArguments() : new[] { typeof(object), typeof(object) };
        }

        /// <summary>Type names as "Namespace.Type, Assembly" and simple values as invariant-culture text.</summary>
        private sealed class DefaultConverter : ITypeNameConverter, ISimpleValueConverter
        {
            public static readonly DefaultConverter Instance = new DefaultConverter();

            public string ConvertToTypeName(Type type)
            {
                return type.IsGenericType ? type.AssemblyQualifiedName : type.FullName + ", " + type.Assembly.GetName().Name;
            }

            public Type ConvertToType(string typeName)
            {
                return Type.GetType(typeName, name =>
                    AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => a.GetName().Name == name.Name) ?? Assembly.Load(name),
                    null, true);
            }

            public string ConvertToString(object value)
            {
                if (value is DateTime) return ((DateTime)value).ToString("o", CultureInfo.InvariantCulture);
                if (value is TimeSpan) return ((TimeSpan)value).ToString("c", CultureInfo.InvariantCulture);
                if (value is byte[]) return Convert.ToBase64String((byte[])value);
                if (value is Type) return ConvertToTypeName((Type)value);
                if (value is IFormattable && !(value is Enum)) return ((IFormattable)value).ToString(null, CultureInfo.InvariantCulture);
                return value.ToString();
            }

            public object ConvertFromString(string text, Type type)
            {
                type = Nullable.GetUnderlyingType(type) ?? type;
                if (type == typeof(string) || type == typeof(object)) return text;
                if (type == typeof(DateTime)) return DateTime.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
                if (type == typeof(TimeSpan)) return TimeSpan.Parse(text, CultureInfo.InvariantCulture);
                if (type == typeof(byte[])) return Convert.FromBase64String(text);
                if (typeof(Type).IsAssignableFrom(type)) return ConvertToType(text);
                if (type.IsEnum) return Enum.Parse(type, text);
                if (type == typeof(Guid)) return new Guid(text);
                return Convert.ChangeType(text, type, CultureInfo.InvariantCulture);
            }
        }
    }
}

namespace Polenter.Serialization.Advanced
{
    /// <summary>Which properties of a type are serialized: public, readable, not indexed, writable or a
    /// collection to fill in place, without an attribute of AttributesToIgnore and not in PropertiesToIgnore.</summary>
    public sealed class PropertyProvider
    {
        private readonly AdvancedSharpSerializerSettings _settings;
        private readonly PropertyCache _cache = new PropertyCache();

        public PropertyProvider(AdvancedSharpSerializerSettings settings)
        {
            _settings = settings;
        }

        public PropertiesToIgnore PropertiesToIgnore
        {
            get { return _settings.PropertiesToIgnore; }
        }

        public IList<PropertyInfo> GetProperties(Type type)
        {
            IList<PropertyInfo> properties = _cache.TryGetPropertyInfos(type);
            if (properties != null) return properties;
            properties = type.GetProperties(BindingFlags.Public | BindingFlags.Instance)
                .Where(p => p.CanRead && p.GetGetMethod() != null && p.GetIndexParameters().Length == 0)
                .Where(p => p.GetSetMethod() != null || !p.PropertyType.IsArray && Tools.IsCollection(p.PropertyType))
                .Where(p => !_settings.AttributesToIgnore.Any(a => Attribute.IsDefined(p, a, true)))
                .Where(p => !PropertiesToIgnore.Contains(type, p.Name))
                .ToList();
            _cache.Add(type, properties);
            return properties;
        }
    }
}
