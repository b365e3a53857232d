using System;

namespace SeldaRio.Tools
{
    /// <summary>
    /// Methamthical helper methods
    /// </summary>
    /// <remarks></remarks>
    public class MathTools
    {
        public MathTools()
        {
           
        }
        /// <summary>
        /// Calculates the Greatest Common Divisor of two integers
        /// </summary>
        /// <param name="Value1">an Integer</param>
        /// <param name="Value2">an Integer</param>
        /// <returns></returns>
        /// <remarks>http://www.vb2themax.com/HtmlDoc/Function/VB2TheMax/SuperMath/Calculation/MathEx_GreatestCommonDivisor.htm</remarks>
        public static int GreatestCommonDivisor(int Value1, int Value2) {

            // Zero for either argument throws, despite the message text mentioning equality.
            if (Value1 == 0 | Value2 == 0)
                throw new ArgumentOutOfRangeException("Value1 cannot equal Value2");

            int d = 1;
            int a = Math.Abs(Value1);
            int b = Math.Abs(Value2);

            if (a == b)
                return a;

            // Shortcut when one divides the other; the Euclid loop below would give the same
            // result.
            if (a > b & a % b == 0)
                return b;

            if (b > a & b % a == 0)
                return a;

            // Euclid's algorithm, e.g. 12 and 18: (12,18)->(18,12)->(12,6)->(6,0), result 6.
            while (b != 0) {
                d = b;
                b = a % b;
                a = d;
            }

            return d;
        }
        /// <summary>
        /// Calculates the multiple of two integers
        /// </summary>
        /// <param name="Value1">an Integer</param>
        /// <param name="Value2">an Integer</param>
        /// <returns></returns>
        /// <remarks>http://www.vb2themax.com/HtmlDoc/Function/VB2TheMax/SuperMath/Calculation/MathEx_LeastCommonMultiply.htm</remarks>
        public static int LeastCommonMultiply(int Value1, int Value2) {
            int a = Math.Abs(Value1);
            int b = Math.Abs(Value2);
            // a divided by the divisor is exact, so rounding changes nothing; dividing first keeps
            // the product smaller, e.g. 4 and 6: 4/2=2, 2*6=12.
            a = checked((int)Math.Round((double)a/(double)GreatestCommonDivisor(a,b)));
            return checked(a * b);
        }

        /// <summary>
        /// Rounds the value up to the next Multiple of a
        /// </summary>
        /// <param name="value"></param>
        /// <param name="multiple"></param>
        /// <returns></returns>
        /// <remarks>See: http://www.vb2themax.com/HtmlDoc/Function/VB2TheMax/SuperMath/Calculation/MathEx_RoudUpToMultipleOf.htm</remarks>
        public static int RoudUpToMultipleOf(int value, int multiple) {
            if (multiple == 0) {
                return 0;
            } else {
                // Adds multiple-1 then truncates, e.g. 13 to multiple 5: 17-2=15; exact multiples
                // stay put, and values near int.MaxValue throw from checked.
                int RoundedValue = checked(multiple + value - 1);
                return checked(RoundedValue - RoundedValue % multiple);
            }
        
        }
    }

}
