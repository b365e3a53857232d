/*
 * Gives a category whose text is looked up as a resource key in the given type's resource set,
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
	public class LocalizedCategoryAttribute : CategoryAttribute
	{

		private static string Localize(string key, Type type)
		{
			var rm = new ResourceManager(type);
			var s = rm.GetString(key);
			if (string.IsNullOrWhiteSpace(s))
			{
				LogManager.DefLogger.Debug("Could not find Key '{0} 'for '{1}' for Type '{2}' and Culture {3}", key, nameof(LocalizedCategoryAttribute), type.ToString(), System.Globalization.CultureInfo.CurrentUICulture.ToString());
				// A missing or blank entry is logged and the key itself is shown.
				return key;
			}
			return s;
		}

		public LocalizedCategoryAttribute(string key, Type type) : base(Localize(key, type))
		{
		}
	}
}
