// Stand-in for the FastColoredTextBox control (not served by the registry): a RichTextBox that colours text through
// styles set over ranges by regular expressions, raises its own TextChanged with the changed range, draws custom
// styles over the text and hosts one AutocompleteMenu. Written from the callers in 011; only the members they use.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace FastColoredTextBoxNS
{
    public class FastColoredTextBox : RichTextBox, ISupportInitialize
    {
        private class StyledSpan
        {
            public Style Style;
            public int Start;
            public int Length;
        }

        private const int WM_PAINT = 0x000F;
        private readonly List<StyledSpan> _Spans = new List<StyledSpan>();
        private readonly List<StyleVisualMarker> _VisualMarkers = new List<StyleVisualMarker>();
        private int _Updating;
        private bool _RestyleDue;
        internal AutocompleteMenu CurrentAutocompleteMenu;

        public FastColoredTextBox()
        {
            AcceptsTab = true;
            DetectUrls = false;
            WordWrap = false;
            HideSelection = false;
        }

        // Settings the designer sets; this stand-in keeps them without acting on them.
        public bool AllowMacroRecording { get; set; }
        public char[] AutoCompleteBracketsList { get; set; }
        public bool AutoIndent { get; set; }
        public bool AutoIndentChars { get; set; }
        public bool AutoIndentExistingLines { get; set; }
        public Size AutoScrollMinSize { get; set; }
        public Brush BackBrush { get; set; }
        public int CharHeight { get; set; }
        public int CharWidth { get; set; }
        public Color DisabledColor { get; set; }
        public bool IsReplaceMode { get; set; }
        public char LeftBracket { get; set; }
        public char RightBracket { get; set; }
        public Padding Paddings { get; set; }
        public ServiceColors ServiceColors { get; set; }
        public int Zoom { get; set; } = 100;

        /// <summary>The colour of the selection highlight (not of the selected text, as in RichTextBox).</summary>
        public new Color SelectionColor { get; set; }

        /// <summary>Raised after every change of the text, with the range that changed (here the whole text).</summary>
        public new event EventHandler<TextChangedEventArgs> TextChanged;

        /// <summary>The whole text.</summary>
        public Range Range
        {
            get { return new Range(this, 0, Text.Length); }
        }

        public void BeginInit() { }

        public void EndInit() { }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if (_Updating > 0) return;
            TextChanged?.Invoke(this, new TextChangedEventArgs(Range));
        }

        internal void SetStyle(Style style, int start, int end, string regexPattern, RegexOptions options)
        {
            string text = Text;
            end = Math.Min(end, text.Length);
            if (start >= end) return;
            foreach (Match m in Regex.Matches(text.Substring(start, end - start), regexPattern, options))
            {
                if (m.Length == 0) continue;
                _Spans.Add(new StyledSpan { Style = style, Start = start + m.Index, Length = m.Length });
            }
            Restyle();
        }

        internal void ClearStyle(Style style, int start, int end)
        {
            if (_Spans.RemoveAll(s => s.Style == style && s.Start < end && s.Start + s.Length > start) > 0) Restyle();
        }

        internal void AddVisualMarker(StyleVisualMarker marker)
        {
            _VisualMarkers.Add(marker);
        }

        /// <summary>Formats the text anew: default colour and font, then each span's style in the order set.</summary>
        private void Restyle()
        {
            if (!IsHandleCreated)
            {
                _RestyleDue = true;
                return;
            }
            _RestyleDue = false;
            _Updating++;
            try
            {
                int selStart = SelectionStart, selLength = SelectionLength;
                int length = Text.Length;
                SelectAll();
                base.SelectionColor = ForeColor;
                SelectionFont = Font;
                foreach (StyledSpan span in _Spans)
                {
                    if (span.Start >= length) continue;
                    Select(span.Start, Math.Min(span.Length, length - span.Start));
                    span.Style.Apply(this);
                }
                Select(selStart, selLength);
            }
            finally
            {
                _Updating--;
            }
            Invalidate();
        }

        internal void SetSelectionTextColor(Color color)
        {
            base.SelectionColor = color;
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            if (_RestyleDue) Restyle();
        }

        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);
            if (m.Msg == WM_PAINT) DrawCustomStyles();
        }

        /// <summary>Styles other than TextStyle draw themselves over the text after each paint.</summary>
        private void DrawCustomStyles()
        {
            _VisualMarkers.Clear();
            int length = Text.Length;
            Graphics g = null;
            try
            {
                foreach (StyledSpan span in _Spans.ToArray())
                {
                    if (span.Style is TextStyle || span.Start >= length) continue;
                    if (g == null) g = CreateGraphics();
                    Range range = new Range(this, span.Start, Math.Min(span.Start + span.Length, length));
                    span.Style.Draw(g, GetPositionFromCharIndex(span.Start), range);
                }
            }
            finally
            {
                if (g != null) g.Dispose();
            }
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            foreach (StyleVisualMarker marker in _VisualMarkers.ToArray())
            {
                if (marker.Rectangle.Contains(e.Location))
                {
                    marker.Style.OnVisualMarkerClick(this, new VisualMarkerEventArgs(marker.Style, marker, e));
                }
            }
        }
    }

    /// <summary>A stretch of the text box's text, from Start up to End (exclusive).</summary>
    public class Range
    {
        private readonly FastColoredTextBox _tb;

        public Range(FastColoredTextBox tb, int start, int end)
        {
            _tb = tb;
            Start = start;
            End = end;
        }

        public FastColoredTextBox tb
        {
            get { return _tb; }
        }

        public int Start { get; }
        public int End { get; }

        public string Text
        {
            get
            {
                string text = _tb.Text;
                int start = Math.Min(Start, text.Length);
                return text.Substring(start, Math.Min(End, text.Length) - start);
            }
        }

        /// <summary>Sets the style on every match of the pattern inside this range.</summary>
        public void SetStyle(Style style, string regexPattern, RegexOptions options)
        {
            _tb.SetStyle(style, Start, End, regexPattern, options);
        }

        /// <summary>Removes the style from the text of this range.</summary>
        public void ClearStyle(Style style)
        {
            _tb.ClearStyle(style, Start, End);
        }
    }

    public class TextChangedEventArgs : EventArgs
    {
        public TextChangedEventArgs(Range changedRange)
        {
            ChangedRange = changedRange;
        }

        public Range ChangedRange { get; }
    }

    /// <summary>Colours of the control's service parts; the designer assigns it, this stand-in keeps it.</summary>
    [Serializable]
    public class ServiceColors
    {
    }
}
