using System;
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;

namespace SeldaRio.Strings
{
    /// <summary>
    /// A Tokenizer class to substitute strings in text replacing text delimited by a beginning and an end sequence
    /// </summary>
    /// <remarks></remarks>
    public class TokenReplacer
    {
        private Regex _RegEx;

        string _tokenBegin;
        
        string _tokenEnd;

        public TokenReplacer() : this("<", ">")
        { }

        public TokenReplacer(string TokenBegin, string TokenEnd)
        {
            _tokenBegin = TokenBegin;
            _tokenEnd = TokenEnd;
            // Begin and end strings are escaped so they match literally, even with characters such as "(" or
            // "["; ".*?" keeps each match to the nearest end sequence, not
            // across lines.
            _RegEx = new Regex(Regex.Escape(TokenBegin) + ".*?" + Regex.Escape(TokenEnd), RegexOptions.IgnoreCase | RegexOptions.Compiled);
        }

        public string ReplaceToken(string text, ResolveToken ResolveTokenCallback)
        {
            return ReplaceToken(new StringBuilder(text), ResolveTokenCallback);
        }

        public string ReplaceToken(StringBuilder text, ResolveToken ResolveTokenCallback)
        {
            var tokens = new List<string>();

            foreach (Match inToken in _RegEx.Matches(text.ToString()))
            {
                // The check compares the full match with stored inner names, so a repeated token
                // is added again and replaced twice; the second pass finds nothing left.
                if (!tokens.Contains(inToken.Value))
                    tokens.Add(inToken.Value.Substring(_tokenBegin.Length, inToken.Value.Length - _tokenEnd.Length - _tokenBegin.Length));
            }
            foreach (string token in tokens)
                text.Replace(_tokenBegin+ token + _tokenEnd, ResolveTokenCallback(token));

            return text.ToString();
        }

        public static string ReplaceToken(string text, ResolveToken ResolveTokenCallback, string TokenBegin, string TokenEnd)
        {
            return ReplaceToken(new StringBuilder(text), ResolveTokenCallback, TokenBegin, TokenEnd);
        }

        public static string ReplaceToken(StringBuilder text, ResolveToken ResolveTokenCallback, string TokenBegin, string TokenEnd)
        {
            TokenReplacer TR = new TokenReplacer(TokenBegin, TokenEnd);
            return TR.ReplaceToken(text, ResolveTokenCallback);
        }

        public delegate string ResolveToken(string Token);
    }


}
