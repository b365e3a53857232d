using Polenter.Serialization.Advanced;
using Polenter.Serialization.Advanced.Xml;

namespace Polenter.Serialization.Core
{
  /// <summary>
  /// Vanced stuff for advanced users
  /// </summary>
	public sealed class AdvancedSharpSerializerXmlSettings : AdvancedSharpSerializerSettings
  {
    #region Properties
    /// <summary>
    /// is used to convert simple values to and from their string representation
    /// </summary>
	  public ISimpleValueConverter SimpleValueConverter
	  {
	    // Left null unless assigned; this class sets no default converter.
	    get;
	    set;
	  }

	  #endregion
  }
}
