/*
 * Keeps the current language as an index into three system languages from the shared settings and
 * maps it to the TEXT_n column used for captions. The static constructor loads the settings and
 * derives the starting index from the startup culture. GetLocalizedText reads the assembly's
 * GlobalTexts resources and returns the ID when no text is found.
 */
using System.Globalization;
using System.Resources;
using SeldaRio.BatchXpert.Configuration;

namespace WeldeNia
{
	public static class LanguageHelper
	{
		private static int _LanguageID;
		private static GeneralBatchXpertSettings Config = GeneralBatchXpertSettings.Instance;
		public static int LanguageID
		{ 
			get { return _LanguageID; }
			// Any int is stored as it is and goes straight into LanguageFieldName.
			set { SetLanguageID(value); }
		 }

		public static string LanguageFieldName {
			get {
				return "TEXT_" + LanguageID;
			}
		}

		public static CultureInfo SystemCulture0 {
			get {
				string sSystemLanguage = GeneralBatchXpertSettings.Instance.SystemLanguage0;

				return new CultureInfo(sSystemLanguage);
			}
		}

		public static CultureInfo SystemCulture1 {
			get {
				string sSystemLanguage = GeneralBatchXpertSettings.Instance.SystemLanguage1;
				return new CultureInfo(sSystemLanguage);
			}
		}

		public static CultureInfo SystemCulture2 {
			get {
				string sSystemLanguage = GeneralBatchXpertSettings.Instance.SystemLanguage2;
				return new CultureInfo(sSystemLanguage);
			}
		}

		static LanguageHelper()
		{
			Config.Load();
			_LanguageID = IntConvertCultureToLanguageID(new CultureInfo(Config.StartupLanguage));
		}

		public static void SetLanguageID(int value)
		{
			_LanguageID = value;
		}

		public static void SetLanguageID(CultureInfo culture)
		{
			_LanguageID = IntConvertCultureToLanguageID(culture);
		}

		private static int IntConvertCultureToLanguageID(CultureInfo culture)
		{
			CultureInfo cultureSys0 = new CultureInfo(Config.SystemLanguage0);
			CultureInfo cultureSys1 = new CultureInfo(Config.SystemLanguage1);
			CultureInfo cultureSys2 = new CultureInfo(Config.SystemLanguage2);
			// Specific cultures are reduced to their parent before the name comparison. For
			// example, with SystemLanguage1 set to de, the culture de-CH becomes de and gives 1; a
			// culture matching neither language 1 nor 2 gives 0.
			if (!culture.IsNeutralCulture) culture = culture.Parent;
			if (culture.ToString() == cultureSys1.ToString()) return 1;
			if (culture.ToString() == cultureSys2.ToString()) return 2;
			{
				return 0;
			}
		}

		private static CultureInfo IntConvertLanguageIDToCulture(int langID)
		{
			// Any index other than 1 or 2, including negative ones, falls back to SystemLanguage0.
			switch (langID)
			{
				case 1: return new CultureInfo(GeneralBatchXpertSettings.Instance.SystemLanguage1);
				case 2: return new CultureInfo(GeneralBatchXpertSettings.Instance.SystemLanguage2);
				default: return new CultureInfo(GeneralBatchXpertSettings.Instance.SystemLanguage0);
			}
		}
		
		public static string GetLocalizedText(string ID)
		{
			// Looks up the current UI culture rather than LanguageID, and a missing or blank entry
			// returns the ID itself, so 'Hardware' stays 'Hardware'.
			var rm = new ResourceManager("WeldeNia.Localization.GlobalTexts", typeof(LanguageHelper).Assembly);
			var text = rm.GetString(ID);
			if (string.IsNullOrWhiteSpace(text)) text = ID;
			return text;
		}
		/// <summary>
		/// The index goes through IntConvertLanguageIDToCulture before the lookup for that culture.
		/// </summary>
		public static string GetLocalizedText(string ID, int langID)
		{
			return GetLocalizedText(ID, IntConvertLanguageIDToCulture(langID));
		}

		public static string GetLocalizedText(string ID, CultureInfo culture)
		{
			var rm = new ResourceManager("WeldeNia.Localization.GlobalTexts", typeof(LanguageHelper).Assembly);
			var text = rm.GetString(ID, culture);
			if (string.IsNullOrWhiteSpace(text)) text = ID;
			return text;
		}

	}
}
