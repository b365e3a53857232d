namespace Polenter.Serialization.Advanced.Serializing
{
    using System.IO;
    using Polenter.Serialization.Core;

    /// <summary>
    /// Serializes a property into a stream.
    /// </summary>
    public interface IPropertySerializer
    {
        /// <summary>
        /// Prepares the specified stream for serialization.
        /// </summary>
        /// <param name="stream">The stream.</param>
        void Open(Stream stream);

        /// <summary>
        /// Serializes the property.
        /// </summary>
        /// <param name="property">The property.</param>
        void Serialize(Property property);

        /// <summary>
        /// Serialization is done. Clean everything.
        /// </summary>
        void Close();
    }
}
