/*
 * Gives a description whose text is looked up as a resource key in the given type's resource set,
 * under the current UI culture, when the attribute is constructed.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Resources;
using SeldaRio.Logging;

namespace SeldaRio.Localization
{
	[AttributeUsage(AttributeTargets.All)]
	public class LocalizedDescriptionAttribute : DescriptionAttribute
	{

		private static string Localize(string key, Type type)
		{
			var rm = new ResourceManager(type);
			var s = rm.GetString(key);
			if (string.IsNullOrWhiteSpace(s))
			{
				LogManager.DefLogger.Debug("Could not find Key '{0} 'for '{1}' for Type '{2}' and Culture {3}", key, nameof(LocalizedDescriptionAttribute), type.ToString(), System.Globalization.CultureInfo.CurrentUICulture.ToString());
				// Falling back to the key keeps the description non-empty when no translation
				// exists.
				return key;
			}
			return s;
		}

		public LocalizedDescriptionAttribute(string key, Type type) : base(Localize(key, type))
		{
		}
	}
}
