using System;
using System.Globalization;
using SeldaRio.BatchXpert.Configuration;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.Localization;

namespace SeldaRio.BatchXpert.Localization
{
    /// <summary>
    /// Keeps the text language (TEXT_0/1/2) of a database in step with the user interface language: the system
    /// language of the BatchXpert settings whose culture the UI culture is (or is a child of) chooses the text; any
    /// other culture shows TEXT_0.
    /// </summary>
    public class BXLangIDManager
    {
        private MaterialConfig _MaterialConfig;

        public BXLangIDManager()
        {
            UICultureChanger.UICultureChanged += (s, e) => Apply(e.NewCulture);
        }

        public MaterialConfig MaterialConfig
        {
            get { return _MaterialConfig; }
            set
            {
                _MaterialConfig = value;
                Apply(CultureInfo.CurrentUICulture);
            }
        }

        private void Apply(CultureInfo Culture)
        {
            if (_MaterialConfig != null)
                _MaterialConfig.LanguageID = GetLanguageID(Culture);
        }

        private static EnumLanguageID GetLanguageID(CultureInfo Culture)
        {
            var settings = GeneralBatchXpertSettings.Instance;
            string[] languages = { settings.SystemLanguage0, settings.SystemLanguage1, settings.SystemLanguage2 };
            for (var c = Culture; c != null && c.Name.Length > 0; c = c.Parent)
                for (int i = 0; i < languages.Length; i++)
                    if (string.Equals(languages[i], c.Name, StringComparison.OrdinalIgnoreCase))
                        return (EnumLanguageID)i;
            return EnumLanguageID.LangID0;
        }
    }
}
