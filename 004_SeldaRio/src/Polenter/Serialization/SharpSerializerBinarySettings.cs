using System.Text;
using Polenter.Serialization.Core;

namespace Polenter.Serialization
{
  /// <summary>
  /// Represents binary setting of serialization
  /// </summary>
  public sealed class SharpSerializerBinarySettings : SharpSerializerSettings<AdvancedSharpSerializerBinarySettings>
  {
    #region ctor
    /// <summary>
    /// Creates a new <see cref="SharpSerializerBinarySettings"/> with default values
    /// </summary>
    public SharpSerializerBinarySettings()
    {
      // Mode is not assigned here, so it keeps default(BinarySerializationMode).
      Encoding = Encoding.UTF8;
    }

    /// <summary>
    /// Creates a new <see cref="SharpSerializerBinarySettings"/> with default <see cref="Encoding"/> and specified <see cref="Mode"/>.
    /// </summary>
    /// <param name="mode">Defines binary format of the serializes steam.</param>
    public SharpSerializerBinarySettings(BinarySerializationMode mode)
    {
      // Same encoding as the parameterless constructor; only Mode differs between the two.
      Encoding = Encoding.UTF8;
      Mode = mode;
    }
    #endregion

    #region Properties

    /// <summary>
    /// Encoding of the stream gets used when  <seealso cref="Mode"/> is set <see cref="BinarySerializationMode.Portable"/>
    /// </summary>
    public Encoding Encoding 
    { 
      get;
      set;
    }

    /// <summary>
    /// Defines the format of the serialized stream. Default value is <see cref="BinarySerializationMode.Portable"/>
    /// </summary>
    public BinarySerializationMode Mode
    {
      // Its starting value comes only from the constructor that was used.
      get;
      set;
    }
    #endregion
  }
}
