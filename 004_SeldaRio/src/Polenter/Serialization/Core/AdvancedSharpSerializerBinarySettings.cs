/*
 * Binary variant of the advanced settings, adding nothing to the base.
 */
namespace Polenter.Serialization.Core
{
  public sealed class AdvancedSharpSerializerBinarySettings:AdvancedSharpSerializerSettings
  {
  }
}
