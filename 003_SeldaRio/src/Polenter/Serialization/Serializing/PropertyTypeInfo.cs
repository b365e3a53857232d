/*
 * Pairs a property with the type expected for it and the type of its actual value, and copies the
 * property's name.
 */
using Polenter.Serialization.Core;
using System;

namespace Polenter.Serialization.Serializing
{
    public sealed class PropertyTypeInfo<TProperty> where TProperty : Property
    {
        /// <summary>
        /// The type passed here becomes ExpectedPropertyType, despite its parameter name, while
        /// ValueType is read from property.Type.
        /// </summary>
        public PropertyTypeInfo(TProperty property, Type valueType)
        {   
            Property = property;
            ExpectedPropertyType = valueType;
            ValueType = property.Type;
            Name = property.Name;
        }

        /// <summary>
        /// Both types are given explicitly, so the value type may differ from property.Type.
        /// </summary>
        public PropertyTypeInfo(TProperty property, Type expectedPropertyType, Type valueType)
        {
            Property = property;
            ExpectedPropertyType = expectedPropertyType;
            ValueType = valueType;
            Name = property.Name;
        }

        public Type ExpectedPropertyType { get; set; }
        public Type ValueType { get; set; }
        public string Name { get; set; }
        public TProperty Property { get; set; }
    }
}
