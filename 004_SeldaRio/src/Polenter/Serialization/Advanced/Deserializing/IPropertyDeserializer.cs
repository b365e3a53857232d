namespace Polenter.Serialization.Advanced.Deserializing
{
    using System.IO;
    using Polenter.Serialization.Core;

    /// <summary>
    /// Deserializes a stream into a property.
    /// </summary>
    public interface IPropertyDeserializer
    {
        /// <summary>
        /// Prepares the specified stream for deserialization.
        /// </summary>
        /// <param name="stream">The stream.</param>
        void Open(Stream stream);

        /// <summary>
        /// Deserializes the property.
        /// </summary>
        /// <returns>the deserialized property</returns>
        Property Deserialize();

        /// <summary>
        /// Deserialization is done. Clean everything.
        /// </summary>
        void Close();
    }
}
