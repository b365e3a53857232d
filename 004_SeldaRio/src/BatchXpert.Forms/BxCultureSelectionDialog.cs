/*
 * Builds the culture choices for the base CultureSelectionDialog from the three system-language
 * names in GeneralBatchXpertSettings. Names that are empty or repeated are left out.
 */
using System.Collections.Generic;
using System.Globalization;
using SeldaRio.BatchXpert.Configuration;
using SeldaRio.Forms;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>The culture selection of the suite: offers the three system languages of the BatchXpert settings.</summary>
    public class BxCultureSelectionDialog : CultureSelectionDialog
    {
        public BxCultureSelectionDialog() : base(SystemCultures())
        {
        }

        private static List<CultureInfo> SystemCultures()
        {
            GeneralBatchXpertSettings settings = GeneralBatchXpertSettings.Instance;
            var cultures = new List<CultureInfo>();
            foreach (string name in new[] { settings.SystemLanguage0, settings.SystemLanguage1, settings.SystemLanguage2 })
            {
                // An unset language slot is skipped, so the dialog can offer fewer than three
                // cultures.
                if (string.IsNullOrEmpty(name)) continue;
                // A name that .NET does not recognise throws CultureNotFoundException here, so the
                // dialog cannot be built.
                var culture = new CultureInfo(name);
                // Equal cultures named in two slots are offered only once.
                if (!cultures.Contains(culture)) cultures.Add(culture);
            }
            return cultures;
        }
    }
}
