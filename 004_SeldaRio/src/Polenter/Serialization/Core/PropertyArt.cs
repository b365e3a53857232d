namespace Polenter.Serialization.Core
{
    using System;

    /// <summary>
    /// Contains possible values of Property.ValueType
    /// </summary>
    public enum PropertyArt
    {
        /// <summary>
        ///  Not handled type
        /// </summary>
        Unknown,
 
        /// <summary>
        /// BCL simple value like: DateTime, char
        /// </summary>
        Simple,

        /// <summary>
        /// Type that has to be serialized recursiv:it has properties.
        /// </summary>
        Complex,

        /// <summary>
        /// System.Collections.ICollection
        /// </summary>
        Collection,

        /// <summary>
        /// Members take positional values, so inserting one here shifts every later value,
        /// including Null and Reference.
        /// </summary>
        Dictionary,

        /// <summary>
        ///  One dimensional array
        /// </summary>
        SingleDimensionalArray,

        /// <summary>
        /// Array with more than 1 dimensions 
        /// </summary>
        MultiDimensionalArray,

        Null,

        Reference
    }
}
