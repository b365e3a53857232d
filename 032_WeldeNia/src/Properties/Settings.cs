/*
 * Holds the editor's per-user settings on the .NET application settings system. Each property
 * reads and writes its value through the base indexer under a key that must equal the property's
 * name, because the settings system finds the attributes and stored values by that name. Changes
 * stay in memory until Save is called.
 */
using System.Configuration;
using System.Drawing;

namespace WeldeNia.Properties
{
    /// <summary>The editor's user settings (window state, icon size and fonts of tree, details and ribbon).</summary>
    internal sealed class Settings : ApplicationSettingsBase
    {
        /// <summary>
        /// Synchronized wraps the instance so reads and writes from several threads are serialized;
        /// every caller shares this one object through Default.
        /// </summary>
        private static readonly Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default { get { return defaultInstance; } }

        /// <summary>True until the settings of an earlier version have been carried over.</summary>
        [UserScopedSetting, DefaultSettingValue("True")]
        public bool UpgradeRequired
        {
            get { return (bool)this["UpgradeRequired"]; }
            set { this["UpgradeRequired"] = value; }
        }

        [UserScopedSetting, DefaultSettingValue("False")]
        public bool Maximized
        {
            get { return (bool)this["Maximized"]; }
            set { this["Maximized"] = value; }
        }

        /// <summary>1 = large icons, anything else small ones.</summary>
        [UserScopedSetting, DefaultSettingValue("0")]
        public int TreeViewImageSize
        {
            get { return (int)this["TreeViewImageSize"]; }
            set { this["TreeViewImageSize"] = value; }
        }

        /// <summary>
        /// With no stored user value, the Font type converter turns the default text into a Font,
        /// here "Microsoft Sans Serif" at 8.25 points.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("Microsoft Sans Serif, 8.25pt")]
        public Font TreeViewFont
        {
            get { return (Font)this["TreeViewFont"]; }
            set { this["TreeViewFont"] = value; }
        }

        [UserScopedSetting, DefaultSettingValue("Microsoft Sans Serif, 8.25pt")]
        public Font DetailViewFont
        {
            get { return (Font)this["DetailViewFont"]; }
            set { this["DetailViewFont"] = value; }
        }

        [UserScopedSetting, DefaultSettingValue("Segoe UI, 9pt")]
        public Font RibbonTabFont
        {
            get { return (Font)this["RibbonTabFont"]; }
            set { this["RibbonTabFont"] = value; }
        }
    }
}
