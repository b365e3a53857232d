/*
 * Supplies a property display name looked up from a type's resources when the attribute is
 * constructed, falling back to the key itself and logging when no text is found.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Resources;

namespace SeldaRio.Localization
{
    [AttributeUsage(AttributeTargets.All)]
    public class LocalizedDisplayNameAttribute: DisplayNameAttribute 
    {
        private static string Localize(string key, Type type)
        {
            var rm = new ResourceManager(type);
            // GetString reads for the current UI culture, so the name reflects whichever culture
            // is active when the attribute instance is created.
            var str = rm.GetString(key);
            if (string.IsNullOrWhiteSpace(str)) 
            {
                 SeldaRio.Logging.LogManager.DefLogger.Debug( "Could not find Key '{0} 'for '{1}' for Type '{2}' and Culture {3}"
                     , key, nameof(LocalizedDisplayNameAttribute), type.ToString(), CultureInfo.CurrentUICulture.ToString());
                // Missing or whitespace-only text yields the key: a key MaxItems with no entry
                // displays as MaxItems.
                return key;
            }
            return str;
        }
        public LocalizedDisplayNameAttribute(string key, Type type) : base(Localize(key, type))
        {
        }
    }
}
