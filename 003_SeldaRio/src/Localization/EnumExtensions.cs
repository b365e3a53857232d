/*
 * Turns an enum value into display text in two parallel ways. GetDescription reads a
 * DescriptionAttribute and GetDisplayName reads a DisplayNameAttribute on the matching field. If
 * there is no attribute, each falls back to a resource string keyed "TypeName.ValueName" from the
 * enum's resource set, and then to the value's name.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Resources;

namespace SeldaRio.Localization
{
	public static class EnumExtensions
	{
		public static string GetDescription(this System.Enum e)
		{
			// For combined flags or undefined numbers, ToString gives text like "Read, Write" or
			// "5". No field matches, so fi is null.
			var fi = e.GetType().GetField(e.ToString());

			var attributes = fi == null ? null : (DescriptionAttribute[])fi.GetCustomAttributes(typeof(DescriptionAttribute), false);
			if ((attributes != null && attributes.Length > 0))
			{
				return attributes[0].Description;
			}
			else
			{
				var rm = new ResourceManager(e.GetType());
				var locStr = rm.GetString(e.GetType().Name + "." + e.ToString());
				if (!string.IsNullOrWhiteSpace(locStr))
				{
					return locStr;
				}
				else
				{
					return e.ToString();
				}
			}
		}

		public static string GetDisplayName(this System.Enum e)
		{
			var fi = e.GetType().GetField(e.ToString());

			var attributes = fi == null ? null : (DisplayNameAttribute[])fi.GetCustomAttributes(typeof(DisplayNameAttribute), false);
			if (attributes != null && attributes.Length > 0)
			{
				return attributes[0].DisplayName;
			}
			else
			{
				var rm = new ResourceManager(e.GetType());
				var locStr = rm.GetString(e.GetType().Name + "." + e.ToString());
				if (!string.IsNullOrWhiteSpace(locStr))
				{
					return locStr;
				}
				else
				{
					return e.ToString();
				}
			}
		}
	}
}
