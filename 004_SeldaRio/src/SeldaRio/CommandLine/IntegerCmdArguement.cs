/*
 * Integer command-line argument with an inclusive range check. Min and Max default to the full int
 * range. DoParse converts the text with int.Parse, and Validate throws ArgumentOutOfRangeException
 * for a value outside Min to Max. The help text mentions the range only when it differs from the
 * full int range.
 */
using System;

namespace SeldaRio.CommandLine
{
    public class IntegerCmdArguement : GenericCmdArgumentBase<int>
    {
        //-----------------------------------------------------
        //  Members
        //-----------------------------------------------------
        private int _Min;
        private int _Max;
        //-----------------------------------------------------
        //  Ctor
        //-----------------------------------------------------
        public IntegerCmdArguement(String Name) : base(Name) { Min = int.MinValue; Max = int.MaxValue; }
        public IntegerCmdArguement(String Name, int DefaultValue) : base(Name, DefaultValue) { Min = int.MinValue; Max = int.MaxValue; }
        /// <summary>
        /// The property setters first reset the range to the full int range, then the fields take
        /// the given bounds. The bounds are not compared, so Min greater than Max makes every value
        /// fail Validate.
        /// </summary>
        public IntegerCmdArguement(String Name, int Min,int Max) : base(Name) { this.Min = int.MinValue; this.Max = int.MaxValue; _Min = Min; _Max = Max; }
        public IntegerCmdArguement(String Name, int DefaultValue, int Min, int Max) : base(Name, DefaultValue) { this.Min = int.MinValue; this.Max = int.MaxValue; _Min = Min; _Max = Max; }
        //-----------------------------------------------------
        //  Properties
        //-----------------------------------------------------
        public int Min { get { return _Min; } set { _Min = value; } }
        public int Max { get { return _Max; } set { _Max = value; } }
        //-----------------------------------------------------
        //  methodes
        //-----------------------------------------------------
        protected override void DoParse(string Argument)
        {
            // int.Parse throws FormatException for non-numeric text, OverflowException beyond the
            // int range and ArgumentNullException for null, which is what a name given without a
            // value delivers.
            Value = int.Parse(Argument);
        }

        protected override void Validate()
        {
            // Bounds are inclusive: with Min 1 and Max 10, both 1 and 10 pass while 0 and 11
            // throw.
            if(this.Value > Max || this.Value < Min)
            {
                throw new ArgumentOutOfRangeException(this.Name, String.Format("the value must be between '{0}' and '{1}'",Min,Max));
            }
        }

        public override string GetHelpText()
        {
            String returnText;
            // Example: the (Name, 1, 10) constructor yields "Integer Number between (1 and 10)"; a
            // range narrowed on one side only is still shown in full, e.g. (0 and 2147483647).
            if (Min == int.MinValue && Max == int.MaxValue)
            {
                if (isOptional)
                {
                    returnText = "Name: " + Name + GetAliasHelpText() + "\r\n(Optional), Integer Number" + "\r\n" + Description;
                }else
                {
                    returnText = "Name: " + Name + GetAliasHelpText() + "\r\n(Required), Integer Number" + "\r\n" + Description;
                }
            }else
            {
                if (isOptional)
                {
                    returnText = "Name: " + Name + GetAliasHelpText() + "\r\n" + String.Format("(Optional), Integer Number between ({0} and {1})", Min, Max) + "\r\n" + Description;
                }else
                {
                    returnText = "Name: " + Name + GetAliasHelpText() + "\r\n" + String.Format("(Required), Integer Number between ({0} and {1})", Min, Max) + "\r\n" + Description;
                }
            }

            return returnText;
        }

        public override string ToString()
        {
            return this.Name + ": " + this.Value.ToString();
        }

    }
}
