/*
 * Helpers for byte arrays, TeeChart series, custom axes, data tables and WinForms controls. The
 * three series Add overloads turn a raw value into a double, or leave it null when the flags mark
 * it invalid or its type is not handled. A null value goes to the nullable Add overload, and a
 * decoded value is added in the series' own color. Two binary searches over a series' X values
 * assume ascending order: one finds the last point at or below a value, the other trims points
 * outside an X range to keep.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Velvibex.GaldaTia.Ms.Common;
using Steema.TeeChart;
using Steema.TeeChart.Styles;

namespace Velvibex.GaldaTia.Mds
{
    internal static class ExtensionMethods
    {
        /// <summary>
        /// Copies length bytes from offset into a new array; Array.Copy throws if that range runs
        /// past the end of the source.
        /// </summary>
        internal static byte[] Extract(this byte[] array, int offset, int length)
        {
            var result = new byte[length];
            Array.Copy(array, offset, result, 0, length);
            return result;
        }

        /// <summary>
        /// Arrays of different length are unequal at once; otherwise it returns false at the first
        /// differing byte.
        /// </summary>
        internal static bool ArrayEquals(this byte[] array1, byte[] array)
        {
            if (array1.Length != array.Length)
                return false;
            for (int i = 0; i < array.Length; i++)
            {
                if (array1[i] != array[i])
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Decodes y only when the flags mark the value valid: an Int32 is read from bytes 4 to 7,
        /// a Double from bytes 0 to 7, and Boolean throws. Any other type leaves the value null.
        /// </summary>
        internal static int Add(this Series series, DateTime x, byte[] y, Type dataType, VariableFlags flags)
        {
            double? dValue = null;
            if (Velvibex.GaldaTia.Ms.Common.ExtensionMethods.IsValidValue(flags))
            {
                if (dataType == typeof(Boolean)) throw new NotImplementedException();
                if (dataType == typeof(Int32))
                    dValue = (double)BitConverter.ToInt32(y, 4);
                else if (dataType == typeof(Double))
                    dValue = BitConverter.ToDouble(y, 0);
            }
            if (dValue == null)
                return series.Add(x, dValue);
            return series.Add(x, dValue.Value, series.Color);
        }
        /// <summary>
        /// Like the byte-array overload, but y is already a double and only the flags decide
        /// whether it is kept.
        /// </summary>
        internal static int Add(this Series series, DateTime x, Double y, VariableFlags flags)
        {
            double? dValue = null;
            if (Velvibex.GaldaTia.Ms.Common.ExtensionMethods.IsValidValue(flags))
            {
                dValue = y;
            }
            if (dValue == null)
                return series.Add(x, dValue);
            return series.Add(x, dValue.Value, series.Color);
        }
        /// <summary>
        /// Maps a boxed value to a double: true to 1.0, false to 0.0, Int32 and Double unchanged;
        /// null or any other type stays null.
        /// </summary>
        internal static int Add(this Series series, DateTime x, object y)
        {
            double? dValue = null;
            if (y != null)
            {
                if (y is Boolean)
                {
                    if ((Boolean)y)
                        dValue = 1.0;
                    else
                        dValue = 0.0;
                }
                else if (y is Int32)
                {
                    dValue = (Int32)y;
                }
                else if (y is Double)
                {
                    dValue = (Double)y;
                }
            }
            if (dValue == null)
                return series.Add(x, dValue);
            return series.Add(x, dValue.Value, series.Color);
        }

        /// <summary>
        /// Each step also checks the neighbour, so it can stop as soon as the target lies between
        /// two points. Example: X = 1, 3, 5 and maxXValue 4: middle 1 holds 3 &lt; 4 and the next
        /// value 5 &gt; 4, so 1 is returned. An exact match returns that index. If the loop ends
        /// without a match, as for an empty series, one where every X exceeds maxXValue or one
        /// where every X is below it, the result is -1.
        /// </summary>
        internal static int GetIndexOfNearestPointBelowOrEqualTo(this Series series, double maxXValue)
        {
            int startIndex = 0;
            int endIndex = series.Count - 1;
            while (startIndex <= endIndex)
            {
                int middleIndex = startIndex + (endIndex - startIndex) / 2;

                var middleXValue = series.XValues[middleIndex];

                if (middleXValue < maxXValue)
                {
                    if (middleIndex < series.XValues.Count - 1 && series.XValues[middleIndex + 1] > maxXValue)
                        return middleIndex;
                    startIndex = middleIndex + 1;
                }
                else if (middleXValue > maxXValue)
                {
                    if (middleIndex > 0 && series.XValues[middleIndex - 1] < maxXValue)
                        return middleIndex - 1;
                    endIndex = middleIndex - 1;
                }
                else
                {
                    return middleIndex;
                }
            }
            return -1;
        }

        /// <summary>
        /// Deletes a leading block and then a trailing block so that roughly one point on each side
        /// of keepPointsFrom..keepPointsTo stays; a series with fewer than two points is left
        /// untouched.
        /// </summary>
        internal static void Delete(this Series series, double keepPointsFrom, double keepPointsTo)
        {
            int from = -1;
            int to = -1;

            if (series.XValues.Count < 2)
                return;

            // Below the second X nothing goes at the front, because the first point is the one
            // kept before the range; beyond the last X, from equals the count and the whole series
            // falls in the deleted block.
            if (keepPointsFrom < series.XValues[1])
                from = 0;
            else if (keepPointsFrom > series.XValues[series.XValues.Count - 1])
                from = series.XValues.Count;
            else
            {
                // Finds the last point at or below keepPointsFrom. Example: X = 1, 3, 5, 7 and
                // keepPointsFrom 4: middle 1 holds 3 < 4 and its next value 5 > 4, so from is 1
                // and Delete(0, 1) leaves 3, 5, 7.
                int startIndex = 0;
                int endIndex = series.XValues.Count - 1;
                while (startIndex <= endIndex && from < 0)
                {
                    int middleIndex = startIndex + (endIndex - startIndex) / 2;

                    var middleXValue = series.XValues[middleIndex];

                    if (middleXValue < keepPointsFrom)
                    {
                        if (series.XValues[middleIndex + 1] > keepPointsFrom)
                            from = middleIndex;
                        startIndex = middleIndex + 1;
                    }
                    else if (middleXValue > keepPointsFrom)
                    {
                        if (series.XValues[middleIndex - 1] < keepPointsFrom)
                            from = middleIndex - 1;
                        endIndex = middleIndex - 1;
                    }
                    else
                    {
                        from = middleIndex;
                    }
                }
            }

            if (from > 0) //intended: do nothing if first point has already been reached
                series.Delete(0, from);
            // do nothing if only one point was kept

            if (series.XValues.Count < 2)
                return;

            // Above the second-to-last X, to equals the count and nothing is removed at the end;
            // below the first X, to is 0 and the trailing deletion clears the series.
            if (keepPointsTo > series.XValues[series.XValues.Count - 2])
                to = series.XValues.Count;
            else if (keepPointsTo < series.XValues[0])
                to = 0;
            else
            {
                // Example: X = 3, 5, 7 and keepPointsTo 4: middle 1 holds 5 > 4 and its
                // predecessor 3 < 4, so to is 2 and only 7 is deleted.
                int startIndex = 0;
                int endIndex = series.XValues.Count - 1;
                while (startIndex <= endIndex && to < 0)
                {
                    int middleIndex = startIndex + (endIndex - startIndex) / 2;

                    var middleXValue = series.XValues[middleIndex];

                    if (middleXValue < keepPointsTo)
                    {
                        if (series.XValues[middleIndex + 1] > keepPointsTo)
                            to = middleIndex + 2;
                            //+1 would suffice to undelete the 'middleIndex+1' entry, however it seems to fix the cut-off issue
                        startIndex = middleIndex + 1;
                    }
                    else if (middleXValue > keepPointsTo)
                    {
                        if (series.XValues[middleIndex - 1] < keepPointsTo)
                            to = middleIndex + 1; //see similar comment above
                        endIndex = middleIndex - 1;
                    }
                    else
                    {
                        to = middleIndex + 1;
                    }
                }
            }

            // A to at or past the count, or still -1, removes nothing.
            if (to < series.XValues.Count && to != -1)
                series.Delete(to, series.XValues.Count - to);
        }

        /// <summary>
        /// Linear scan comparing each axis with == and stopping at the first match.
        /// </summary>
        internal static bool Contains(this CustomAxes axes, Axis axis)
        {
            foreach (Axis a in axes)
            {
                if (a == axis) return true;
            }
            return false;
        }

        /// <summary>
        /// Casts each row returned by DataTable.Select to T; a row of another type makes the cast
        /// throw.
        /// </summary>
        internal static T[] Select<T>(this DataTable table, string filterExpression) where T : DataRow
        {
            DataRow[] dataRows = table.Select(filterExpression);
            T[] result = new T[dataRows.Length];
            for (int i = 0; i < result.Length; i++)
            {
                result[i] = (T)dataRows[i];
            }

            return result;
        }

        /// <summary>
        /// Centers the control on the rectangle in the rectangle's coordinates. Example: a 100-wide
        /// rectangle at X 20 and a 40-wide control give X = 50 - 20 + 20 = 50.
        /// </summary>
        internal static void CenterOn(this Control control, Rectangle rectangle)
        {
            control.Location = new Point(rectangle.Width/2 - control.Width/2 + rectangle.X,
                                         rectangle.Height/2 - control.Height/2 + rectangle.Y);
        }

        /// <summary>
        /// Uses origin 0,0 and the target's size, so the result places a control inside
        /// targetControl.
        /// </summary>
        internal static void CenterOn(this Control control, Control targetControl)
        {
            control.Location = new Point(targetControl.Width / 2 - control.Width / 2,
                                         targetControl.Height / 2 - control.Height / 2);
        }
    }
}
