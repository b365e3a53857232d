/*
 * Text helpers that treat a null text as empty and clamp positions and lengths to the text instead
 * of throwing.
 */
using System;

namespace SeldaRio.ExpressionEvaluation.Extensions
{
    /// <summary>
    /// Text functions of the expression evaluator, e.g. <c>UCase(Left(Name, 3))</c>.
    /// Positions count from 1 as in Visual Basic; lengths beyond the text are cut to it.
    /// </summary>
    public class EvalStrings
    {
        public int Len(string text)
        {
            return (text ?? "").Length;
        }

        public string Left(string text, int length)
        {
            text = text ?? "";
            // A negative length gives "", and a length that is too long gives the whole text:
            // Left("abc", 5) is "abc".
            return text.Substring(0, Math.Min(Math.Max(length, 0), text.Length));
        }

        public string Right(string text, int length)
        {
            text = text ?? "";
            length = Math.Min(Math.Max(length, 0), text.Length);
            // Right("abcdef", 2) takes Substring(4), giving "ef".
            return text.Substring(text.Length - length);
        }

        public string Mid(string text, int start, int length)
        {
            text = text ?? "";
            // Mid("abcdef", 2, 3): from is 1, the length is min(3, 5), so the result is "bcd". A
            // start of 0 or less counts as 1, and a start past the end gives "".
            int from = Math.Min(Math.Max(start - 1, 0), text.Length);
            return text.Substring(from, Math.Min(Math.Max(length, 0), text.Length - from));
        }

        public string UCase(string text)
        {
            // Upper and lower case follow the current culture.
            return (text ?? "").ToUpper();
        }

        public string LCase(string text)
        {
            return (text ?? "").ToLower();
        }

        public string Trim(string text)
        {
            return (text ?? "").Trim();
        }

        public string Replace(string text, string find, string replacement)
        {
            text = text ?? "";
            // String.Replace throws on an empty search text, so the text is returned unchanged
            // instead.
            if (string.IsNullOrEmpty(find)) return text;
            // A null replacement removes each match.
            return text.Replace(find, replacement ?? "");
        }
    }
}
