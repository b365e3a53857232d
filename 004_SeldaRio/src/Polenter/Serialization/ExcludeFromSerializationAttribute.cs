using System;
namespace Polenter.Serialization
{
  /// <summary>
  /// Properties marked with this attribute are not serialized.
  /// It is included by default in the AttributesToIgnore list (See <see cref="SharpSerializerXmlSettings.AdvancedSettings">AdvancedSettings property</see>) 
  /// so that such a property would not be included.
  /// </summary>
  [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = false)]
  public sealed class ExcludeFromSerializationAttribute : System.Attribute
  {
  }
}
