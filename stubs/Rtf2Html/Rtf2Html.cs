// Stand-in for Itenso.Rtf2Html (the Itenso RTF converter, not served by the registry), written from
// the calls of 005 Reporting (RtfToHtmlRenderer): the settings it sets and Convert(rtf). The
// conversion itself is done by the served package RtfPipe.
using System;
using System.Collections.Generic;

namespace Itenso.Rtf2Html
{
    /// <summary>
    /// Converts an RTF text to a complete HTML page (RtfPipe gives the body).
    /// </summary>
    public class Rtf2Html
    {
        private readonly Rtf2HtmlSettings _settings = new Rtf2HtmlSettings();

        public Rtf2HtmlSettings settings
        {
            get { return _settings; }
        }

        public string Convert(string rtf)
        {
            var pipeSettings = new RtfPipe.RtfHtmlSettings();
            string html = RtfPipe.Rtf.ToHtml(rtf, pipeSettings);
            string tab;
            if (settings.SpecialCharacters.TryGetValue("Tabulator", out tab)) html = html.Replace("\t", tab);
            return "<!DOCTYPE html>\r\n<html><head><meta charset=\"utf-8\"></head><body>" + html + "</body></html>";
        }
    }

    /// <summary>
    /// How the HTML is written. RtfPipe always embeds pictures as data URIs and writes inline
    /// styles, and nothing is saved to disk, so EmbedImage, SaveHtml, SaveImage and
    /// UseInlineStyles are only kept as given; the special characters are replaced.
    /// </summary>
    public class Rtf2HtmlSettings
    {
        public bool EmbedImage { get; set; } = true;
        public bool SaveHtml { get; set; }
        public bool SaveImage { get; set; }
        public bool UseInlineStyles { get; set; } = true;

        internal readonly Dictionary<string, string> SpecialCharacters = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        /// <summary>
        /// "Name=html" pairs separated by commas, e.g. "Tabulator=&amp;nbsp;&amp;nbsp;".
        /// </summary>
        public string SpecialCharsRepresentation
        {
            get
            {
                var pairs = new List<string>();
                foreach (var pair in SpecialCharacters) pairs.Add(pair.Key + "=" + pair.Value);
                return string.Join(",", pairs.ToArray());
            }
            set
            {
                SpecialCharacters.Clear();
                foreach (string pair in (value ?? "").Split(','))
                {
                    int eq = pair.IndexOf('=');
                    if (eq > 0) SpecialCharacters[pair.Substring(0, eq).Trim()] = pair.Substring(eq + 1);
                }
            }
        }
    }
}
