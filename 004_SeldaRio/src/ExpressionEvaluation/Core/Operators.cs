/*
 * Applies the unary and binary operators to boxed values whose types are known only at run time.
 * Binary dispatches on the operator text: joining and the date and time-span cases are handled
 * inline, arithmetic goes to Arithmetic, and/or/xor go to Logical, and everything else to Compare
 * followed by one of six relational tests. Arithmetic first turns each side into a number with
 * AsNumber, then uses whole-number, Decimal or Double math, tried in that order. Whole results
 * pass through Whole, which narrows them to Int32 when they fit. Operator names must be lower
 * case, since 'and' or 'mod' are matched literally.
 */
using System;
using System.Globalization;

namespace SeldaRio.ExpressionEvaluation.Core
{
    /// <summary>
    /// The operators on late-bound values. Whole numbers stay whole (Integer, or Long when they
    /// outgrow it) except for "/", which always gives a Double; Decimal stays Decimal unless a
    /// Double takes part. "+" joins texts when one side is a String; "&amp;" always joins.
    /// Dates and time spans add and subtract; AND/OR/XOR/NOT are logical on Booleans and bitwise
    /// on whole numbers.
    /// </summary>
    internal static class Operators
    {
        public static bool IsNumeric(object Value)
        {
            return Value is int || Value is long || Value is double || Value is decimal || Value is float
                || Value is short || Value is byte || Value is sbyte || Value is ushort || Value is uint || Value is ulong;
        }

        /// <summary>
        /// ulong is not whole here, so ulong values take the Double path in Arithmetic and are
        /// rejected by Not and Logical.
        /// </summary>
        private static bool IsWhole(object Value)
        {
            return Value is int || Value is long || Value is short || Value is byte || Value is sbyte || Value is ushort || Value is uint;
        }

        public static bool ToBoolean(object Value)
        {
            if (Value is bool) return (bool)Value;
            // Any non-zero number is True, e.g. 0.5 gives True and 0 gives False.
            if (IsNumeric(Value)) return Convert.ToDouble(Value, CultureInfo.InvariantCulture) != 0;
            // Texts must read True or False, case ignored; '1' throws FormatException.
            if (Value is string) return bool.Parse((string)Value);
            throw new InvalidCastException(string.Format("'{0}' is not a Boolean", Value ?? "Nothing"));
        }

        public static object Not(object Value)
        {
            if (Value is bool) return !(bool)Value;
            // Bitwise complement on 64 bits, then narrowed: NOT 5 gives Integer -6.
            if (IsWhole(Value)) return Whole(~Convert.ToInt64(Value, CultureInfo.InvariantCulture));
            throw new InvalidOperationException(string.Format("NOT is not defined for '{0}'", Value ?? "Nothing"));
        }

        public static object Negate(object Value)
        {
            // Negation happens in Int64, so negating Integer -2147483648 gives Long 2147483648
            // instead of overflowing.
            if (IsWhole(Value)) return Whole(-Convert.ToInt64(Value, CultureInfo.InvariantCulture));
            if (Value is decimal) return -(decimal)Value;
            // Single, ulong and Double values are all negated as Double.
            if (IsNumeric(Value)) return -Convert.ToDouble(Value, CultureInfo.InvariantCulture);
            if (Value is TimeSpan) return ((TimeSpan)Value).Negate();
            throw new InvalidOperationException(string.Format("'-' is not defined for '{0}'", Value ?? "Nothing"));
        }

        public static object Binary(string Operator, object Left, object Right)
        {
            switch (Operator)
            {
                case "&":
                    // Both sides become text in the current culture, and Nothing becomes an empty
                    // text, so 1.5 & Nothing gives 1.5 written with the culture's decimal
                    // separator.
                    return Convert.ToString(Left, CultureInfo.CurrentCulture) + Convert.ToString(Right, CultureInfo.CurrentCulture);
                case "+":
                    // One String side is enough to make '+' join: 1 + '2' gives '12', while 1 -
                    // '2' goes through Arithmetic and gives Double -1.
                    if (Left is string || Right is string) return Convert.ToString(Left, CultureInfo.CurrentCulture) + Convert.ToString(Right, CultureInfo.CurrentCulture);
                    if (Left is DateTime && Right is TimeSpan) return (DateTime)Left + (TimeSpan)Right;
                    // A time span plus a date gives a DateTime in either order.
                    if (Left is TimeSpan && Right is DateTime) return (DateTime)Right + (TimeSpan)Left;
                    if (Left is TimeSpan && Right is TimeSpan) return (TimeSpan)Left + (TimeSpan)Right;
                    return Arithmetic(Operator, Left, Right);
                case "-":
                    // Date minus date gives a TimeSpan; date minus time span gives a DateTime.
                    if (Left is DateTime && Right is DateTime) return (DateTime)Left - (DateTime)Right;
                    if (Left is DateTime && Right is TimeSpan) return (DateTime)Left - (TimeSpan)Right;
                    if (Left is TimeSpan && Right is TimeSpan) return (TimeSpan)Left - (TimeSpan)Right;
                    return Arithmetic(Operator, Left, Right);
                case "*":
                case "/":
                case "\\":
                case "mod":
                case "^":
                    return Arithmetic(Operator, Left, Right);
                case "and":
                case "or":
                case "xor":
                    return Logical(Operator, Left, Right);
                default:
                    // All relational operators share one three-way comparison; an unlisted
                    // operator text reaches the exception below only after Compare has run.
                    int c = Compare(Left, Right);
                    switch (Operator)
                    {
                        case "=": return c == 0;
                        case "<>": return c != 0;
                        case "<": return c < 0;
                        case ">": return c > 0;
                        case "<=": return c <= 0;
                        case ">=": return c >= 0;
                    }
                    throw new InvalidOperationException("Unknown operator " + Operator);
            }
        }

        private static object Logical(string Operator, object Left, object Right)
        {
            if (Left is bool && Right is bool)
            {
                bool l = (bool)Left, r = (bool)Right;
                // Both sides are already evaluated, so and/or do not short-circuit here.
                return Operator == "and" ? l && r : Operator == "or" ? l || r : l ^ r;
            }
            // Boolean and whole number do not mix: True and 1 throws.
            if (IsWhole(Left) && IsWhole(Right))
            {
                long l = Convert.ToInt64(Left, CultureInfo.InvariantCulture), r = Convert.ToInt64(Right, CultureInfo.InvariantCulture);
                return Whole(Operator == "and" ? l & r : Operator == "or" ? l | r : l ^ r);
            }
            throw new InvalidOperationException(string.Format("{0} is not defined for '{1}' and '{2}'", Operator.ToUpperInvariant(), Left ?? "Nothing", Right ?? "Nothing"));
        }

        private static object Arithmetic(string Operator, object Left, object Right)
        {
            Left = AsNumber(Left, Operator);
            Right = AsNumber(Right, Operator);
            // '^' always gives a Double, e.g. 2 ^ 3 = 8.0.
            if (Operator == "^") return Math.Pow(Convert.ToDouble(Left, CultureInfo.InvariantCulture), Convert.ToDouble(Right, CultureInfo.InvariantCulture));
            // Both sides become Int64 first, then the division truncates toward zero: 7 \ 2 = 3,
            // -7 \ 2 = -3, and 7.5 \ 2 rounds 7.5 to 8 first and gives 4; a zero divisor throws
            // DivideByZeroException.
            if (Operator == "\\") return Whole(Convert.ToInt64(Left, CultureInfo.InvariantCulture) / Convert.ToInt64(Right, CultureInfo.InvariantCulture));
            // '/' skips the whole-number branch, so 7 / 2 gives Double 3.5 even for two Integers.
            if (IsWhole(Left) && IsWhole(Right) && Operator != "/")
            {
                long l = Convert.ToInt64(Left, CultureInfo.InvariantCulture), r = Convert.ToInt64(Right, CultureInfo.InvariantCulture);
                switch (Operator)
                {
                    // checked makes Int64 overflow throw OverflowException; a result within Int64
                    // but outside Int32 comes back as Long, e.g. 2147483647 + 1 gives Long
                    // 2147483648.
                    case "+": return Whole(checked(l + r));
                    case "-": return Whole(checked(l - r));
                    case "*": return Whole(checked(l * r));
                    // mod keeps the sign of the left side: -7 mod 3 = -1.
                    default: return Whole(l % r);
                }
            }
            // Decimal wins over whole numbers but loses to Double or Single: Decimal 1.5 + 1 stays
            // Decimal, but Decimal 1.5 + '1' is Double, because AsNumber reads texts as Double.
            if ((Left is decimal || Right is decimal) && !(Left is double || Right is double || Left is float || Right is float))
            {
                decimal l = Convert.ToDecimal(Left, CultureInfo.InvariantCulture), r = Convert.ToDecimal(Right, CultureInfo.InvariantCulture);
                switch (Operator)
                {
                    case "+": return l + r;
                    case "-": return l - r;
                    case "*": return l * r;
                    case "/": return l / r;
                    default: return l % r;
                }
            }
            // Double division by zero gives Infinity or NaN instead of throwing, whereas the
            // Decimal branch throws.
            double a = Convert.ToDouble(Left, CultureInfo.InvariantCulture), b = Convert.ToDouble(Right, CultureInfo.InvariantCulture);
            switch (Operator)
            {
                case "+": return a + b;
                case "-": return a - b;
                case "*": return a * b;
                case "/": return a / b;
                default: return a % b;
            }
        }

        /// <summary>
        /// A number, or a text that reads as a number in the invariant culture.
        /// </summary>
        private static object AsNumber(object Value, string Operator)
        {
            if (IsNumeric(Value)) return Value;
            double d;
            // Texts are read with the invariant culture whatever the current one is, so '1.5' is
            // one and a half while '1,5' is rejected and throws below.
            if (Value is string && double.TryParse((string)Value, NumberStyles.Float, CultureInfo.InvariantCulture, out d)) return d;
            // True counts as Integer -1 and False as Integer 0, so True + 1 gives 0.
            if (Value is bool) return (bool)Value ? -1 : 0;
            throw new InvalidOperationException(string.Format("'{0}' is not defined for '{1}'", Operator, Value ?? "Nothing"));
        }

        private static object Whole(long Value)
        {
            // Results that fit in Int32 come back as Integer, larger ones as Long: 5 gives Integer
            // 5, and 3000000000 gives Long.
            if (Value >= int.MinValue && Value <= int.MaxValue) return (int)Value;
            return Value;
        }

        /// <summary>
        /// Numbers compare by value, texts ordinally, dates, time spans and Booleans among
        /// themselves; Nothing equals only Nothing or an empty text.
        /// </summary>
        private static int Compare(object Left, object Right)
        {
            // Nothing equals Nothing or an empty text and is smaller than anything else, so
            // Nothing < 0 is True.
            if (Left == null || Right == null)
            {
                object other = Left ?? Right;
                if (other == null || (other is string && ((string)other).Length == 0)) return 0;
                return Left == null ? -1 : 1;
            }
            if (IsNumeric(Left) && IsNumeric(Right))
            {
                // When either side is Decimal, both are compared as Decimal to keep its precision.
                if (Left is decimal || Right is decimal) return Convert.ToDecimal(Left, CultureInfo.InvariantCulture).CompareTo(Convert.ToDecimal(Right, CultureInfo.InvariantCulture));
                return Convert.ToDouble(Left, CultureInfo.InvariantCulture).CompareTo(Convert.ToDouble(Right, CultureInfo.InvariantCulture));
            }
            double d;
            // A number against a text compares numerically when the text reads as a number: 10 >
            // '9' is True, whereas '10' > '9' compares two texts and is False.
            if (IsNumeric(Left) && Right is string && double.TryParse((string)Right, NumberStyles.Float, CultureInfo.InvariantCulture, out d))
                return Convert.ToDouble(Left, CultureInfo.InvariantCulture).CompareTo(d);
            if (IsNumeric(Right) && Left is string && double.TryParse((string)Left, NumberStyles.Float, CultureInfo.InvariantCulture, out d))
                return d.CompareTo(Convert.ToDouble(Right, CultureInfo.InvariantCulture));
            // Same-type values such as dates, time spans or Booleans use their own ordering (False
            // < True); texts are excluded so that they compare ordinally below.
            if (Left.GetType() == Right.GetType() && Left is IComparable && !(Left is string)) return ((IComparable)Left).CompareTo(Right);
            if (Left.GetType().IsEnum || Right.GetType().IsEnum)
            {
                // An enum against a number compares both as Int64.
                if (IsNumeric(Left) || IsNumeric(Right)) return Convert.ToInt64(Left, CultureInfo.InvariantCulture).CompareTo(Convert.ToInt64(Right, CultureInfo.InvariantCulture));
            }
            // Fallback: both sides as text in the current culture, compared by char code, so case
            // matters and 'a' > 'B'.
            return string.CompareOrdinal(Convert.ToString(Left, CultureInfo.CurrentCulture), Convert.ToString(Right, CultureInfo.CurrentCulture));
        }
    }
}
