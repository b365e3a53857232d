using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using static Microsoft.VisualBasic.CompilerServices.Operators;

namespace SeldaRio.Strings
{
    /// <summary>
    /// Translates LabView IntegerRange strings into IntegerRange objects
    /// </summary>
    public class IntegerRangeStringBuilder
    {
        //public functions

        /// <summary>
        /// Parses a LabView Array String into a List of Integerranges
        /// </summary>
        /// <param name="StringRepresentation">The LabView Integer Range Array</param>
        /// <returns></returns>
        public static List<IntegerRange> Parse(string StringRepresentation)
        {
            // Input "1-5,7..9" gives two ranges, 1-5 and 7-9. Empty input still splits into one
            // empty part, which fails to parse and throws.
            List<IntegerRange> oList = new List<IntegerRange>();

            //first split the string at the comma
            string[] StringArray = StringRepresentation.Split(',');

            //the parse each partial string
            foreach (string unsplit_string in StringArray)
            {
                // Any failure in a part, whatever its type, becomes one ArgumentException naming
                // that part. The parts before it are discarded.
                try
                {
                    oList.Add(IntegerRange.ParseNew(unsplit_string));
                }
                catch (Exception)
                {
                    // The original exception is not attached as the inner exception.
                    throw new ArgumentException("Part of list cannot be parsed. Invalid Format at '" + unsplit_string + "'");
                }
            }

            // The parts keep their input order. Duplicates or overlapping ranges are not merged.
            return oList;
        }

        /// <summary>
        /// Compiles a list of IntegerRanges into a Labview Arraystring
        /// </summary>
        /// <param name="IntegerList">The refrenece to the IntegerRange list</param>
        /// <returns></returns>
        public static string Compile(ref List<IntegerRange> IntegerList)
        {
            //first of all, check of the list contains items, otherwise return empty String
            if (IntegerList.Count == 0)
                return ("");

            //use a stringbuilder to compile the new string
            System.Text.StringBuilder newstring = new System.Text.StringBuilder();

            //compile list into string.
            foreach (IntegerRange current in IntegerList)
                newstring.Append(current.ToString() + ",");

            //if the last character is a comma, remove it
            if (CompareString(newstring[(newstring.Length - 1)].ToString(), ",", false) == 0)
                newstring.Remove((newstring.Length - 1), 1);

            //convert string builder to string
            return newstring.ToString();
        }
    }

    /// <summary>
    /// Start and End are not checked against each other, so Start may exceed End.
    /// </summary>
    public class IntegerRange
    {
        private int _Start;
        public int Start
        {
            get
            {
                return _Start;
            }
            set
            {
                _Start = value;
            }
        }
        private int _End;
        public int End
        {
            get
            {
                return _End;
            }
            set
            {
                _End = value;
            }
        }
        public int Length
        {
            get
            {
                // Counts both ends, so 3-7 gives 5. The checked arithmetic throws
                // OverflowException instead of wrapping.
                return checked(End - Start + 1);
            }
            set
            {
                // Keeps Start and moves End. Start 3 with Length 5 gives End 7, and Length 0 gives
                // End 2.
                End = checked(Start + value - 1);
            }
        }
        public IntegerRange()
        {
            Start = 0;
            End = 0;
        }
        /// <summary>
        /// The arguments are stored as given, with no ordering or range check.
        /// </summary>
        public IntegerRange(int Start, int End)
        {
            this.Start = 0;
            this.End = 0;
            _Start = Start;
            _End = End;
        }

        public override string ToString()
        {
            // Always writes the dash form, so "7..9" comes back out as "7-9". Compile relies on
            // this to produce strings that Parse reads again.
            return (Conversions.ToString(Start) + "-" + Conversions.ToString(End));
        }

        /// <summary>
        /// Accepts "a-b", "a..b", "a...b" or a single number "n". The delimiters are tried in that
        /// order.
        /// </summary>
        public void Parse(string range)
        {
            //parse the string into tow tokens
            string[] StringArray = null;
            if (range.Contains("-"))
            {
                StringArray = range.Split('-');
            }
            else if (range.Contains("..."))
            {
                // RemoveEmptyEntries drops the empty pieces between the dots, so "7...9" gives "7"
                // and "9".
                StringArray = range.Split(new char[] { '.' }, StringSplitOptions.RemoveEmptyEntries);
            }
            else if (range.Contains(".."))
            {
                StringArray = range.Split(new char[] { '.' }, StringSplitOptions.RemoveEmptyEntries);
            }
            else
            {
                //if no delimiter is present, assume scale of one
                StringArray = new string[] { Conversions.ToString(int.Parse(range)), Conversions.ToString(int.Parse(range)) };
            }

            //check if the split was successful
            if (StringArray == null)
                throw new InvalidExpressionException("The Range can not be parsed");

            //set up the class
            this.Start = Conversions.ToInteger(StringArray[0]);
            // Conversions.ToInteger throws on text that is not numeric, and the caller turns that
            // into its ArgumentException.
            this.End = Conversions.ToInteger(StringArray[1]);
        }
        public static IntegerRange ParseNew(string range)
        {
            IntegerRange r = new IntegerRange();

            r.Parse(range);

            return r;
        }
    }
}
