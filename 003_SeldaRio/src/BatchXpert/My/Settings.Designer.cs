using Microsoft.VisualBasic;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Configuration;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.BatchXpert.My
{
    [GeneratedCode("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "14.0.0.0"), EditorBrowsable(EditorBrowsableState.Advanced)]
    internal sealed class MySettings : ApplicationSettingsBase
    {
        private static MySettings defaultInstance = ((MySettings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new MySettings())));

        public MySettings()
        {
        }

        /// <summary>
        /// Exposes the singleton instance of the Settings class to the rest of the application.
        /// </summary>
        public static MySettings Default
        {
            get
            {
                MySettings instance = defaultInstance;
                return instance;
            }
        }
    }
}

namespace SeldaRio.BatchXpert.My
{
    [HideModuleName, DebuggerNonUserCode, StandardModule]
    internal sealed class MySettingsProperty
    {
        /// <summary>
        /// Provides access to the application settings (My.Settings).
        /// </summary>
        /// <returns>The default instance of MySettings.</returns>
        [HelpKeyword("My.Settings")]
        internal static MySettings Settings
        {
            get
            {
                MySettings settings = MySettings.Default;
                return settings;
            }
        }
    }
}
