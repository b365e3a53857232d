/*
 * Helpers for the chart and archive code: byte-array slicing and comparison, adding time-stamped
 * values to TeeChart series, binary searches over a series' X values, an identity check on custom
 * axes, typed DataTable selection and centring of WinForms controls. The three Add overloads share
 * one rule: a value that cannot be decoded, or whose flags are not valid, is added as null rather
 * than as a coloured point. The search and trim methods expect XValues sorted ascending and keep
 * no state between calls.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;

using Velvibex.GaldaTia.Ms.Common;
using Steema.TeeChart;
using Steema.TeeChart.Styles;
using System.Drawing;

namespace Velvibex.GaldaTia.Mds
{
    internal static class ExtensionMethods
    {
        /// <summary>
        /// Copies length bytes starting at offset into a new array; Array.Copy throws when the
        /// range runs past the source, e.g. offset 6 and length 4 on an 8-byte array.
        /// </summary>
        internal static byte[] Extract(this byte[] array, int offset, int length)
        {
            byte[] result = new byte[length];
            Array.Copy(array, offset, result, 0, length);
            return result;
        }

        /// <summary>
        /// Arrays of different lengths are unequal before any byte is compared; otherwise the first
        /// differing byte ends the loop.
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
        /// Decodes raw bytes by dataType: bool is 1 only when the first byte is exactly 1, int is
        /// read from the four bytes at offset 4, so y needs at least eight bytes, and double comes
        /// from the first eight bytes. Any other type, or invalid flags, leaves value null.
        /// </summary>
        internal static int Add(this Series series, DateTime x, byte[] y, Type dataType, VariableFlags flags)
        {
            double? value = null;

            if (flags.IsValidValue())
            {
                if (dataType == typeof(bool))
                {
                    value = y[0] == 1 ? 1 : 0;
                }
                else if (dataType == typeof(int))
                {
                    value = BitConverter.ToInt32(y, sizeof(int));
                }
                else if (dataType == typeof(double))
                {
                    value = BitConverter.ToDouble(y, 0);
                }
            }

            // A null is handed to the Add overload that takes a nullable value.
            if (value.HasValue)
                return series.Add(x, value.Value, series.Color);
            else
                return series.Add(x, value);
        }

        internal static int Add(this Series series, DateTime x, double y, VariableFlags flags)
        {
            double? value = null;

            if (flags.IsValidValue())
            {
                value = y;
            }

            if (value.HasValue)
                return series.Add(x, value.Value, series.Color);
            else
                return series.Add(x, value);
        }

        /// <summary>
        /// A bool becomes 1 or 0, and int and double are widened; null or any other boxed type, a
        /// float for instance, is added as null.
        /// </summary>
        internal static int Add(this Series series, DateTime x, object y)
        {
            double? value = null;

            if (y != null)
            {
                if (y is bool)
                    value = ((bool)y) ? 1 : 0;
                else if (y is int)
                    value = (int)y;
                else if (y is double)
                    value = (double)y;
            }

            if (value.HasValue)
                return series.Add(x, value.Value, series.Color);
            else
                return series.Add(x, value);
        }

        /// <summary>
        /// Returns the last index whose X is at most maxXValue by checking a neighbour of mid:
        /// below the target with a right neighbour above gives mid, above it with a left neighbour
        /// below gives mid - 1. Example: X = 1,3,5 and target 4 gives mid 1, where 3 &lt; 4 &lt; 5,
        /// so 1. Returns -1 for an empty series, a target before the first X, or one past the last
        /// X, since the last index has no right neighbour.
        /// </summary>
        internal static int GetIndexOfNearestPointBelowOrEqualTo(this Series series, double maxXValue)
        {
            int low = 0;
            int high = series.Count - 1;

            while (low <= high)
            {
                int mid = low + (high - low) / 2;

                if (series.XValues[mid] < maxXValue)
                {
                    if (mid < series.XValues.Count - 1 && series.XValues[mid + 1] > maxXValue)
                        return mid;

                    low = mid + 1;
                }
                else if (series.XValues[mid] > maxXValue)
                {
                    if (mid > 0 && series.XValues[mid - 1] < maxXValue)
                        return mid - 1;

                    high = mid - 1;
                }
                else
                    return mid;
            }

            return -1;
        }

        /// <summary>
        /// Trims the series to the range while keeping the point just outside each end. Example: X
        /// = 0,10,20,30,40 and range 15 to 25: the first search finds 10 &lt; 15 &lt; 20 and
        /// deletes one point; on 10,20,30,40 the second finds 20 &lt; 25 &lt; 30, sets 3 and
        /// removes the 40, leaving 10,20,30.
        /// </summary>
        internal static void Delete(this Series series, double keepPointsFrom, double keepPointsTo)
        {
            #region Delete points before Min

            int deletePointsBeforeMin = -1;
            int deletePointsAfterMax = -1;

            if (series.XValues.Count < 2)
                return;

            // A start before the second point means nothing is cut at the front; a start past the
            // last point deletes every point.
            if (keepPointsFrom < series.XValues[1])
                deletePointsBeforeMin = 0;
            else if (keepPointsFrom > series.XValues[series.XValues.Count - 1])
                deletePointsBeforeMin = series.XValues.Count;
            else
            {
                int low = 0;
                int high = series.XValues.Count - 1;

                while (low <= high && deletePointsBeforeMin < 0)
                {
                    int mid = low + (high - low) / 2;

                    if (series.XValues[mid] < keepPointsFrom)
                    {
                        if (series.XValues[mid + 1] > keepPointsFrom)
                        {
                            deletePointsBeforeMin = mid;
                        }

                        low = mid + 1;
                    }
                    else if (series.XValues[mid] > keepPointsFrom)
                    {
                        if (series.XValues[mid - 1] < keepPointsFrom)
                        {
                            deletePointsBeforeMin = mid - 1;
                        }

                        high = mid - 1;
                    }
                    else
                        deletePointsBeforeMin = mid;
                }
            }

            if (deletePointsBeforeMin > 0)
                series.Delete(0, deletePointsBeforeMin);

            #endregion

            #region Delete points behind Max

            if (series.XValues.Count < 2)
                return;

            if (keepPointsTo > series.XValues[series.XValues.Count - 2])
                deletePointsAfterMax = series.XValues.Count;
            else if (keepPointsTo < series.XValues[0])
                deletePointsAfterMax = 0;
            else
            {
                int low = 0;
                int high = series.XValues.Count - 1;

                while (low <= high && deletePointsAfterMax < 0)
                {
                    int mid = low + (high - low) / 2;

                    if (series.XValues[mid] < keepPointsTo)
                    {
                        if (series.XValues[mid + 1] > keepPointsTo)
                        {
                            deletePointsAfterMax = mid + 2;
                        }

                        low = mid + 1;
                    }
                    else if (series.XValues[mid] > keepPointsTo)
                    {
                        if (series.XValues[mid - 1] < keepPointsTo)
                        {
                            deletePointsAfterMax = mid + 1;
                        }

                        high = mid - 1;
                    }
                    else
                        deletePointsAfterMax = mid + 1;
                }
            }

            if (deletePointsAfterMax < series.XValues.Count && deletePointsAfterMax != -1)
                series.Delete(deletePointsAfterMax, series.XValues.Count - deletePointsAfterMax);

            #endregion
        }

        /// <summary>
        /// Compares by reference, so only the very same Axis instance counts.
        /// </summary>
        internal static bool Contains(this CustomAxes axes, Axis axis)
        {
            foreach (Axis a in axes)
                if (ReferenceEquals(a, axis))
                    return true;

            return false;
        }

        /// <summary>
        /// Casts each matching row to the typed row class; no match gives an empty array, and a row
        /// of another type throws InvalidCastException.
        /// </summary>
        internal static T[] Select<T>(this DataTable table, string filterExpression) where T : DataRow
        {
            DataRow[] drs = table.Select(filterExpression);
            T[] result = new T[drs.Length];

            for (int i = 0; i < result.Length; i++)
                result[i] = (T)drs[i];

            return result;
        }
        /// <summary>
        /// Aligns the two centres with integer halving. Example: a 100x50 rectangle at (10,20) and
        /// a 40x10 control give location (40,40).
        /// </summary>
        internal static void CenterOn(this Control control, Rectangle rectangle)
        {
            control.Location = new Point((rectangle.Width / 2 - control.Width / 2) + rectangle.X, (rectangle.Height / 2 - control.Height / 2) + rectangle.Y);
        }

        /// <summary>
        /// Uses only the target's size, relative to origin (0,0), so this centres the control
        /// inside targetControl when targetControl is its parent.
        /// </summary>
        internal static void CenterOn(this Control control, Control targetControl)
        {
            control.Location = new Point((targetControl.Width / 2 - control.Width / 2), (targetControl.Height / 2 - control.Height / 2));
        }
    }
}
