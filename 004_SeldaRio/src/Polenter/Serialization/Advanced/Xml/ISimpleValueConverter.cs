using System;

namespace Polenter.Serialization.Advanced.Xml
{
    /// <summary>
    /// Converts simple values to string and back.
    /// </summary>
    public interface ISimpleValueConverter
    {
        string ConvertToString(object value);
        /// <summary>
        /// The target type is passed in because the text alone does not say what to build.
        /// </summary>
        object ConvertFromString(string text, Type type);
    }
}
