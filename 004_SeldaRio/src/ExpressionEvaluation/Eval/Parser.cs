/*
 * Converts an expression string into an opCode tree in two passes. Tokenize first splits the whole
 * text into a token list that always ends with an End token. A chain of Parse methods, one per
 * precedence level, then walks that list with the cursor _Pos, and each level gets its operands
 * from the next higher level. Names are bound to an environment object while parsing, so an
 * unknown name fails here rather than on evaluation. Syntax errors are SyntaxErrorException and
 * unknown names are EvaluateException, both with 1-based positions.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using SeldaRio.ExpressionEvaluation.Core;

namespace SeldaRio.Eval
{
    /// <summary>
    /// Turns an expression text into a tree of opCodes (recursive descent). Precedence, lowest
    /// first: OR, XOR, AND, NOT, comparison (= == &lt;&gt; != &lt; &gt; &lt;= &gt;=), + - &amp;,
    /// * / \ MOD, ^, unary minus, then names, calls, member access (a.b(c)), literals and
    /// parentheses. Keywords are case-insensitive; strings are in double quotes ("" for a quote).
    /// </summary>
    internal sealed class Parser
    {
        private enum Kind { Number, Text, Name, Symbol, End }

        private struct Token
        {
            public Kind Kind;
            public string Text;
            /// <summary>
            /// For a number this is the parsed int, long or double, and for a string its unescaped
            /// content. Text keeps the raw source slice, including quotes.
            /// </summary>
            public object Value;
            /// <summary>
            /// The 0-based offset of the token's first character; messages add 1. The End token
            /// carries the length of the text.
            /// </summary>
            public int Position;
        }

        private readonly string _Source;
        private readonly object[] _Environment;
        private readonly List<Token> _Tokens = new List<Token>();
        /// <summary>
        /// Index of Current in _Tokens. It only advances after a check has matched a non-End token,
        /// so it never passes the final End token and Current stays in range.
        /// </summary>
        private int _Pos;

        public Parser(string Source, object[] Environment)
        {
            // A null source becomes empty text, which Parse then rejects as an empty expression.
            _Source = Source ?? "";
            _Environment = Environment;
        }

        public opCode Parse()
        {
            Tokenize();
            // Text that is empty or only whitespace yields nothing but the End token.
            if (Current.Kind == Kind.End) throw new SyntaxErrorException("The expression is empty");
            opCode result = ParseOr();
            // Tokens left over after a complete expression, as in "1 2", are reported at the first
            // extra one.
            if (Current.Kind != Kind.End) throw Unexpected();
            return result;
        }

        #region Tokenizer
        private void Tokenize()
        {
            int i = 0;
            string s = _Source;
            while (i < s.Length)
            {
                char c = s[i];
                if (char.IsWhiteSpace(c)) { i++; continue; }
                int start = i;
                // A number may start with a digit or with a point followed by a digit, so ".5" is
                // read as 0.5.
                if (char.IsDigit(c) || (c == '.' && i + 1 < s.Length && char.IsDigit(s[i + 1])))
                {
                    while (i < s.Length && char.IsDigit(s[i])) i++;
                    bool isReal = false;
                    // The point joins the number only when a digit follows it; in "1.x" it stays a
                    // separate symbol for member access.
                    if (i + 1 < s.Length && s[i] == '.' && char.IsDigit(s[i + 1]))
                    {
                        isReal = true;
                        i++;
                        while (i < s.Length && char.IsDigit(s[i])) i++;
                    }
                    // The exponent is taken only when digits follow its optional sign; in "2e" the
                    // number ends at 2 and "e" becomes a name.
                    if (i < s.Length && (s[i] == 'e' || s[i] == 'E'))
                    {
                        int e = i + 1;
                        if (e < s.Length && (s[e] == '+' || s[e] == '-')) e++;
                        if (e < s.Length && char.IsDigit(s[e]))
                        {
                            isReal = true;
                            i = e;
                            while (i < s.Length && char.IsDigit(s[i])) i++;
                        }
                    }
                    string text = s.Substring(start, i - start);
                    object value;
                    long l;
                    // Whole numbers become int when they fit ("42"), long above int.MaxValue
                    // ("3000000000"), and double when too large even for long.
                    if (isReal) value = double.Parse(text, CultureInfo.InvariantCulture);
                    else if (long.TryParse(text, NumberStyles.None, CultureInfo.InvariantCulture, out l)) value = l <= int.MaxValue ? (object)(int)l : l;
                    else value = double.Parse(text, CultureInfo.InvariantCulture);
                    Add(Kind.Number, text, value, start);
                }
                else if (c == '"')
                {
                    var sb = new System.Text.StringBuilder();
                    i++;
                    while (true)
                    {
                        // The position given is that of the opening quote.
                        if (i >= s.Length) throw new SyntaxErrorException("Unterminated string starting at position " + (start + 1));
                        if (s[i] == '"')
                        {
                            // Two quotes in a row stand for one, so the source "a""b" yields the
                            // text a"b.
                            if (i + 1 < s.Length && s[i + 1] == '"') { sb.Append('"'); i += 2; continue; }
                            i++;
                            break;
                        }
                        sb.Append(s[i]);
                        i++;
                    }
                    Add(Kind.Text, s.Substring(start, i - start), sb.ToString(), start);
                }
                else if (char.IsLetter(c) || c == '_')
                {
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_')) i++;
                    Add(Kind.Name, s.Substring(start, i - start), null, start);
                }
                else
                {
                    // Two-character operators are tried before single characters, so "<=" is not
                    // split into "<" and "=".
                    string two = i + 1 < s.Length ? s.Substring(i, 2) : "";
                    if (two == "<>" || two == "<=" || two == ">=" || two == "==" || two == "!=" || two == "&&" || two == "||")
                    {
                        Add(Kind.Symbol, two, null, start);
                        i += 2;
                    }
                    else if ("+-*/\\^&(),.=<>!".IndexOf(c) >= 0)
                    {
                        Add(Kind.Symbol, c.ToString(), null, start);
                        i++;
                    }
                    else throw new SyntaxErrorException(string.Format("Unexpected character '{0}' at position {1}", c, start + 1));
                }
            }
            // Every token list ends with End, which the grammar uses to detect the end of the
            // text.
            Add(Kind.End, "", null, s.Length);
        }

        private void Add(Kind kind, string text, object value, int position)
        {
            _Tokens.Add(new Token { Kind = kind, Text = text, Value = value, Position = position });
        }
        #endregion

        #region Grammar
        private Token Current { get { return _Tokens[_Pos]; } }

        private bool IsSymbol(params string[] symbols)
        {
            if (Current.Kind != Kind.Symbol) return false;
            return Array.IndexOf(symbols, Current.Text) >= 0;
        }

        private bool IsKeyword(string keyword)
        {
            // Keywords are Name tokens compared case-insensitively, so "AND", "And" and "and" all
            // match.
            return Current.Kind == Kind.Name && string.Equals(Current.Text, keyword, StringComparison.OrdinalIgnoreCase);
        }

        private SyntaxErrorException Unexpected()
        {
            if (Current.Kind == Kind.End) return new SyntaxErrorException("Unexpected end of expression");
            return new SyntaxErrorException(string.Format("Unexpected '{0}' at position {1}", Current.Text, Current.Position + 1));
        }

        private void Expect(string symbol)
        {
            if (!IsSymbol(symbol)) throw Unexpected();
            _Pos++;
        }

        private opCode ParseOr()
        {
            opCode left = ParseXor();
            // "||" builds the same "or" node as the keyword, so BinaryOp only ever sees one
            // spelling.
            while (IsKeyword("or") || IsSymbol("||"))
            {
                _Pos++;
                // The loop builds left-associative trees: a or b or c becomes (a or b) or c.
                left = new BinaryOp("or", left, ParseXor());
            }
            return left;
        }

        private opCode ParseXor()
        {
            opCode left = ParseAnd();
            while (IsKeyword("xor"))
            {
                _Pos++;
                left = new BinaryOp("xor", left, ParseAnd());
            }
            return left;
        }

        private opCode ParseAnd()
        {
            opCode left = ParseNot();
            while (IsKeyword("and") || IsSymbol("&&"))
            {
                _Pos++;
                left = new BinaryOp("and", left, ParseNot());
            }
            return left;
        }

        private opCode ParseNot()
        {
            // The recursion allows "not not x". NOT sits below comparison, so "not a = b" parses
            // as not (a = b).
            if (IsKeyword("not") || IsSymbol("!"))
            {
                _Pos++;
                return new UnaryOp("not", ParseNot());
            }
            return ParseComparison();
        }

        private opCode ParseComparison()
        {
            opCode left = ParseAdditive();
            while (IsSymbol("=", "==", "<>", "!=", "<", ">", "<=", ">="))
            {
                // "==" and "!=" are stored as "=" and "<>", so evaluation has one spelling of
                // each.
                string op = Current.Text;
                if (op == "==") op = "=";
                if (op == "!=") op = "<>";
                _Pos++;
                left = new BinaryOp(op, left, ParseAdditive());
            }
            return left;
        }

        private opCode ParseAdditive()
        {
            opCode left = ParseMultiplicative();
            // "&" shares the level of + and -, so a & b + c is (a & b) + c.
            while (IsSymbol("+", "-", "&"))
            {
                string op = Current.Text;
                _Pos++;
                left = new BinaryOp(op, left, ParseMultiplicative());
            }
            return left;
        }

        private opCode ParseMultiplicative()
        {
            opCode left = ParsePower();
            while (IsSymbol("*", "/", "\\") || IsKeyword("mod"))
            {
                // Lowercased so that "MOD" or "Mod" reaches BinaryOp as "mod".
                string op = Current.Text.ToLowerInvariant();
                _Pos++;
                left = new BinaryOp(op, left, ParsePower());
            }
            return left;
        }

        private opCode ParsePower()
        {
            opCode left = ParseUnary();
            // The right side comes from ParsePower again, which makes "^" right-associative: 2^3^2
            // is 2^(3^2). Because the base comes from ParseUnary, -2^2 parses as (-2)^2.
            if (IsSymbol("^"))
            {
                _Pos++;
                return new BinaryOp("^", left, ParsePower());
            }
            return left;
        }

        private opCode ParseUnary()
        {
            if (IsSymbol("-"))
            {
                _Pos++;
                return new UnaryOp("-", ParseUnary());
            }
            if (IsSymbol("+"))
            {
                _Pos++;
                // Unary plus builds no node; its operand is returned as it is.
                return ParseUnary();
            }
            return ParsePostfix(ParsePrimary());
        }

        private opCode ParsePostfix(opCode target)
        {
            // Each ".name" wraps the tree built so far, so a.b.c(1) becomes MemberOp(MemberOp(a,
            // b), c, [1]).
            while (IsSymbol("."))
            {
                _Pos++;
                if (Current.Kind != Kind.Name) throw Unexpected();
                string name = Current.Text;
                _Pos++;
                target = new MemberOp(target, name, ParseArguments());
            }
            return target;
        }

        /// <summary>
        /// The argument list after a name, or null when no parenthesis follows.
        /// </summary>
        private opCode[] ParseArguments()
        {
            // "f" gives null and "f()" an empty array; NameOp and MemberOp pass this difference on
            // to Members.Get.
            if (!IsSymbol("(")) return null;
            _Pos++;
            var args = new List<opCode>();
            if (!IsSymbol(")"))
            {
                // Each argument is a full expression starting from the lowest precedence; commas
                // separate them.
                args.Add(ParseOr());
                while (IsSymbol(","))
                {
                    _Pos++;
                    args.Add(ParseOr());
                }
            }
            Expect(")");
            return args.ToArray();
        }

        private opCode ParsePrimary()
        {
            Token t = Current;
            switch (t.Kind)
            {
                case Kind.Number:
                case Kind.Text:
                    _Pos++;
                    return new ConstantOp(t.Value);
                case Kind.Symbol:
                    // No other symbol can start an operand.
                    if (t.Text != "(") throw Unexpected();
                    _Pos++;
                    // Parentheses produce no node of their own; only the inner tree is returned.
                    opCode inner = ParseOr();
                    Expect(")");
                    return inner;
                case Kind.Name:
                    string lower = t.Text.ToLowerInvariant();
                    // These literals are matched case-insensitively and become constants, so they
                    // are never bound to an environment object.
                    if (lower == "true" || lower == "false")
                    {
                        _Pos++;
                        return new ConstantOp(lower == "true");
                    }
                    if (lower == "nothing" || lower == "null")
                    {
                        _Pos++;
                        return new ConstantOp(null);
                    }
                    // Binary keywords cannot begin an operand. "not" never reaches this point
                    // because ParseNot consumes it first.
                    if (lower == "and" || lower == "or" || lower == "xor" || lower == "mod") throw Unexpected();
                    _Pos++;
                    opCode[] args = ParseArguments();
                    // Only a call with parentheses becomes an IfOp, which evaluates just the
                    // chosen branch; a bare "if" is bound like any other name.
                    if ((lower == "if" || lower == "iif") && args != null)
                    {
                        // if() and calls with more than three arguments are refused while parsing,
                        // so IfOp can index its arguments without checks.
                        if (args.Length < 1 || args.Length > 3) throw new SyntaxErrorException(string.Format("'{0}' at position {1} takes a condition and up to two values", t.Text, t.Position + 1));
                        return new IfOp(args);
                    }
                    // The NameOp keeps the name as written, with its original case.
                    return new NameOp(Bind(t), t.Text, args);
                default:
                    throw Unexpected();
            }
        }

        /// <summary>
        /// The environment object that holds the name: the first one added wins.
        /// </summary>
        private object Bind(Token name)
        {
            for (int i = 0; i < _Environment.Length; i++)
            {
                if (Members.Has(_Environment[i], name.Text)) return _Environment[i];
            }
            // An unknown name fails here, before anything is evaluated.
            throw new EvaluateException(string.Format("Unknown name '{0}' at position {1}", name.Text, name.Position + 1));
        }
        #endregion
    }
}
