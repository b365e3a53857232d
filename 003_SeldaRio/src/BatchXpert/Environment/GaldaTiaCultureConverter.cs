/*
 * Maps between a fixed set of numeric language IDs and .NET neutral cultures through one static
 * list built when the type is initialized. Both lookups scan that list in order and return the
 * first match, and fall back to English when nothing matches.
 */
using System.Collections.Generic;
using System.Globalization;

namespace SeldaRio.BatchXpert.Environment
{
  public class GaldaTiaCultureConverter
  {
    /// <summary>
    /// The list is public and mutable, so entries added or removed at run time change what both
    /// lookup methods return.
    /// </summary>
    public static List<LanguageMappingItem> LanguageMapping = InitLanguageMapping();

    public enum GaldaTiaLanguageId
    {
      English = 9,
      Spanish = 10,
      German = 7,
      French = 12,
      Russian = 25,
      Italian = 16,
      Chinese = 4,
      Dutch = 19,
      Greek = 8,
      Portuguese = 22,
      Polish = 21,
      Turkish = 31,
      Cyrilic = 5,
    }

    private static List<LanguageMappingItem> InitLanguageMapping()
    {
      List<LanguageMappingItem> result = new List<LanguageMappingItem>();
      result.Add(new LanguageMappingItem(GaldaTiaLanguageId.English, new CultureInfo("en")));
      result.Add(new LanguageMappingItem(GaldaTiaLanguageId.Spanish, new CultureInfo("es")));
      result.Add(new LanguageMappingItem(GaldaTiaLanguageId.German, new CultureInfo("de")));
      result.Add(new LanguageMappingItem(GaldaTiaLanguageId.French, new CultureInfo("fr")));
      result.Add(new LanguageMappingItem(GaldaTiaLanguageId.Russian, new CultureInfo("ru")));
      result.Add(new LanguageMappingItem(GaldaTiaLanguageId.Italian, new CultureInfo("it")));
      result.Add(new LanguageMappingItem(GaldaTiaLanguageId.Chinese, new CultureInfo("zh")));
      result.Add(new LanguageMappingItem(GaldaTiaLanguageId.Dutch, new CultureInfo("nl")));
      result.Add(new LanguageMappingItem(GaldaTiaLanguageId.Greek, new CultureInfo("el")));
      result.Add(new LanguageMappingItem(GaldaTiaLanguageId.Portuguese, new CultureInfo("pt")));
      result.Add(new LanguageMappingItem(GaldaTiaLanguageId.Polish, new CultureInfo("pl")));
      result.Add(new LanguageMappingItem(GaldaTiaLanguageId.Turkish, new CultureInfo("tr")));
      result.Add(new LanguageMappingItem(GaldaTiaLanguageId.Cyrilic, new CultureInfo("cs")));
      return result;
    }

    /// <summary>
    /// Pairs one language ID with one culture. ToString shows the native name, then the English
    /// name, for example "Deutsch, German".
    /// </summary>
    public class LanguageMappingItem
    {
      private GaldaTiaLanguageId _GaldaTiaLangID;
      private CultureInfo _CultureInfo;

      public GaldaTiaLanguageId GaldaTiaLangID
      {
        get
        {
          return this._GaldaTiaLangID;
        }
        set
        {
          this._GaldaTiaLangID = value;
        }
      }

      public CultureInfo CultureInfo
      {
        get
        {
          return this._CultureInfo;
        }
        set
        {
          this._CultureInfo = value;
        }
      }

      public LanguageMappingItem()
      {
        this.GaldaTiaLangID = GaldaTiaLanguageId.English;
        this.CultureInfo = new CultureInfo("en");
      }

      public LanguageMappingItem(GaldaTiaLanguageId GaldaTiaLangID, CultureInfo CultureInfo)
      {
        this.GaldaTiaLangID = GaldaTiaLanguageId.English;
        this.CultureInfo = new CultureInfo("en");
        this._GaldaTiaLangID = GaldaTiaLangID;
        this._CultureInfo = CultureInfo;
      }

      public override string ToString()
      {
        return this.CultureInfo.NativeName + ", " + this.CultureInfo.EnglishName;
      }
    }

    /// <summary>
    /// Walks from the culture up its parent chain and compares each name with the list entries. A
    /// specific culture starts at its parent, so "de-AT" is tested as "de" and yields German, while
    /// a neutral culture is tested as itself. For "ja-JP" no name matches, the walk reaches the
    /// invariant culture, whose Name is empty, and the loop stops and returns English.
    /// </summary>
    public static GaldaTiaLanguageId CultureToGaldaTiaLanguageID(CultureInfo culture)
    {
      if (!culture.IsNeutralCulture)
        culture = culture.Parent;
      for (; culture.Name != ""; culture = culture.Parent)
      {
        foreach (LanguageMappingItem item in LanguageMapping)
        {
          // Matching is by exact culture name, and every list entry holds a neutral name such as
          // "fr".
          if (item.CultureInfo.ToString() == culture.ToString())
            return item.GaldaTiaLangID;
        }
      }
      return GaldaTiaLanguageId.English;
    }

    /// <summary>
    /// Returns the CultureInfo instance stored in the list for that ID. An ID with no entry, for
    /// example a cast integer, gets a new "en" culture instead.
    /// </summary>
    public static CultureInfo GaldaTiaLanguageIDCulture(GaldaTiaLanguageId GaldaTiaLanguageId)
    {
      foreach (LanguageMappingItem item in LanguageMapping)
      {
        if (item.GaldaTiaLangID == GaldaTiaLanguageId)
          return item.CultureInfo;
      }
      return new CultureInfo("en");
    }
  }
}
