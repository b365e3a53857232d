namespace Polenter.Serialization.Advanced.Serializing
{
    using System;

    /// <summary>
    /// Converts a type to its name and back.
    /// </summary>
    public interface ITypeNameConverter
    {
        /// <summary>
        /// Gives the name of the type.
        /// </summary>
        /// <param name="type">The type.</param>
        /// <returns>name of the type</returns>
        string ConvertToTypeName(Type type);

        /// <summary>
        /// Gives the type of the name.
        /// </summary>
        /// <param name="typeName">Name of the type.</param>
        /// <returns>the type</returns>
        Type ConvertToType(string typeName);
    }
}
