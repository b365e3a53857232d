/*
 * Converts between comma-separated integer list text, such as "1,3-5,7..8", and List<int>. Parse
 * expands each entry, which is either a single number or an inclusive range written with "-", ".."
 * or "...". Compile sorts a list and collapses consecutive runs into "start-end" entries, so its
 * output uses only the "-" range form.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.Strings
{
    public class IntegerListStringBuilder
    {

        public IntegerListStringBuilder()
        {
            

        }

        /// <summary>
        /// Entries are appended in the order they are read, so "5,1-2" gives [5,1,2] and
        /// overlapping ranges repeat values; a range whose start is greater than its end adds
        /// nothing.
        /// </summary>
        public static List<int> Parse(string StringRepresentation) {

            List<int> ret = new List<int>();
            String[] entries = StringRepresentation.Split(',');
           
            for (int i = 0; i < entries.Length; i++)
            {
                try
                {
                    
                    String s = entries[i];

                    if (s.Contains("-"))
                    {

                        //it's from-to
                        string[] se = s.Split('-');
                        int start = Conversions.ToInteger(se[0]);
                        int end = Conversions.ToInteger(se[1]);

                        for (int j = start; j <= end; j++)
                            ret.Add(j);
                    }
                    else if (s.Contains("..."))
                    {

                        //it's from..to
                        string[] se = s.Split(new char[] { '.' }, StringSplitOptions.RemoveEmptyEntries);
                        // Splitting on '.' with empty entries removed leaves the two bounds for
                        // both "..." and "..", so "7...9" gives se = ["7","9"].
                        int start = Conversions.ToInteger(se[0]);
                        int end = Conversions.ToInteger(se[1]);

                        for (int j = start; j <= end; j++)
                            ret.Add(j);

                    }
                    else if (s.Contains(".."))
                    {

                        //it's from..to
                        string[] se = s.Split(new char[] { '.' }, StringSplitOptions.RemoveEmptyEntries);
                        int start = Conversions.ToInteger(se[0]);
                        int end = Conversions.ToInteger(se[1]);

                        for (int j = start; j <= end; j++)
                            ret.Add(j);

                    } else {
                        //it's single value
                        ret.Add(Conversions.ToInteger(entries[i]));
                    }

                } catch ( Exception ex) {
                    // Any failure inside an entry, for example "3.." where se has no second
                    // element, is reported as an ArgumentException that quotes that entry.
                    throw new ArgumentException("Part of list cannot be parsed. Invalid Format at '" + entries[i] + "'");
                }
            }

            return ret;
        }

        

        /// <summary>
        /// The caller's list is sorted in place, so it comes back ordered; an empty list gives an
        /// empty string.
        /// </summary>
        public static string Compile(ref List<int> IntegerList) {

            
            if (IntegerList.Count == 0) {
                return "";
            }else {
                StringBuilder sb = new StringBuilder();
                
                bool seqstarted = false;
                int lastelem = IntegerList[0];
                IntegerList.Sort();
                foreach (int item in IntegerList) {

                    // Example for [1,2,3,5]: 2 and 3 each follow their predecessor and keep the
                    // run open; 5 does not, so "-3" closes the run after "1" and ",5" follows,
                    // giving "1-3,5". Duplicates never match, so [2,2] gives "2,2". The addition
                    // is checked and throws OverflowException when lastelem is int.MaxValue.
                    if (checked(lastelem + 1) == item) {
                        seqstarted = true;
                    } else {
                        if (seqstarted) {
                            seqstarted = false;
                            sb.Append("-");
                            sb.Append(lastelem);
                        }
                        // The first item is written with no comma before it; every later item
                        // needs one.
                        if (sb.Length != 0)
                            sb.Append(",");

                        sb.Append(item);
                    }
                    lastelem = item;
                }
                // A run still open after the last item is closed here, so [4,5,6] gives "4-6".
                if (seqstarted) {
                    sb.Append("-");
                    sb.Append(lastelem);
                }

                return sb.ToString();
            }

        }
    }

}
