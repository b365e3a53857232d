using System;
using System.Globalization;

namespace SeldaRio.ExpressionEvaluation.Extensions
{
    /// <summary>
    /// Conversion functions of the expression evaluator, e.g. <c>CInt("12") + 1</c>.
    /// Texts are read in the current culture, like Visual Basic's conversions.
    /// </summary>
    public class EvalConvert
    {
        public string CStr(object value)
        {
            return Convert.ToString(value, CultureInfo.CurrentCulture);
        }

        public int CInt(object value)
        {
            return (int)Math.Round(Convert.ToDouble(value, CultureInfo.CurrentCulture));
        }

        public double CDbl(object value)
        {
            return Convert.ToDouble(value, CultureInfo.CurrentCulture);
        }

        public bool CBool(object value)
        {
            return Convert.ToBoolean(value, CultureInfo.CurrentCulture);
        }

        public DateTime CDate(object value)
        {
            return Convert.ToDateTime(value, CultureInfo.CurrentCulture);
        }

        /// <summary>
        /// Formats a number or date with a .NET format string, e.g. Format(3.14159, "0.00").
        /// </summary>
        public string Format(object value, string format)
        {
            var formattable = value as IFormattable;
            if (formattable == null) return Convert.ToString(value, CultureInfo.CurrentCulture);
            return formattable.ToString(format, CultureInfo.CurrentCulture);
        }
    }
}
