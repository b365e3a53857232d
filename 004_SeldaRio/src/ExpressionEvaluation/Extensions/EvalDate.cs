/*
 * Gives expressions date values and their parts; they work in local time and the current culture.
 */
using System;
using System.Globalization;

namespace SeldaRio.ExpressionEvaluation.Extensions
{
    /// <summary>
    /// Date functions of the expression evaluator, e.g. <c>Year(Now)</c> or
    /// <c>DateFormat(AddDays(Today(), -1), "yyyy-MM-dd")</c>.
    /// </summary>
    public class EvalDate
    {
        public DateTime Today()
        {
            // The current local date at midnight, with no time of day.
            return DateTime.Today;
        }

        public int Year(DateTime date)
        {
            return date.Year;
        }

        public int Month(DateTime date)
        {
            return date.Month;
        }

        public int Day(DateTime date)
        {
            return date.Day;
        }

        public int Hour(DateTime date)
        {
            return date.Hour;
        }

        public int Minute(DateTime date)
        {
            return date.Minute;
        }

        public DateTime AddDays(DateTime date, double days)
        {
            // Negative days go back, and fractions add hours: 0.5 adds 12 hours.
            return date.AddDays(days);
        }

        public string DateFormat(DateTime date, string format)
        {
            // Month and day names and separators come from the current culture.
            return date.ToString(format, CultureInfo.CurrentCulture);
        }
    }
}
