/*
 * Pattern strings for System.Text.RegularExpressions, covering character-class checks, format
 * checks and text-processing patterns. The character-class patterns put a '*' between ^ and $, so
 * each of them also accepts the empty string.
 */
namespace SeldaRio.Constants
{
    public class RegEx
    {
        public const string Alpha = "^[a-zA-Z]*$";
        public const string AlphaUpperCase = "^[A-Z]*$";
        public const string AlphaLowerCase = "^[a-z]*$";
        public const string AlphaNumeric = "^[a-zA-Z0-9]*$";
        public const string AlphaNumericSpace = "^[a-zA-Z0-9 ]*$";
        public const string AlphaNumericSpaceDash = "^[a-zA-Z0-9 \\-]*$";
        public const string AlphaNumericSpaceDashUnderscore = "^[a-zA-Z0-9 \\-_]*$";
        /// <summary>
        /// Each octet alternative allows only 0 to 255, so an octet written as 256 fails the match.
        /// </summary>
        public const string IpV4Adress = "^\\b(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\\b*$";
        public const string Binary = "^[0-1]*$";
        public const string Hexadezimal = "^[0-9A-Fa-f]*$";
        public const string Email = "^([0-9a-zA-Z]+[-._+&])*[0-9a-zA-Z]+@([-0-9a-zA-Z]+[.])+[a-zA-Z]{2,6}$";
        public const string SqlInjectionPrevention = "(?ix)\\w*((\\%27)|(\\'))((\\%6F)|o|(\\%4F))((\\%72)|r|(\\%52))";
        public const string RtfToText = "\\{\\*?\\\\[^{}]+}|[{}]|\\\\\\n?[A-Za-z]+\\n?(?:-?\\d+)?[ ]?";
        public const string FindRtfHexIdentifiers = "\\\\\'[0-9a-fA-F][0-9a-fA-F]";
        /// <summary>
        /// Case-insensitive. go must be followed by a non-letter and must not follow -- on its
        /// line, so a GO inside a line comment is not matched, nor is a GO with no character after
        /// it.
        /// </summary>
        public const string SplitSqlGoStatementes = @"(?i-msnx:\b(?<!-{2,}.*)go[^a-zA-Z])";
        public const string MatchSqlMultiLineComments = @"(/\*(.|[\r\n])*?\*/)";
        public const string MatchSqlSingleLineComments = @"(--(.*|[\r\n]))";
    }
}
