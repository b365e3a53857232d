using System;

namespace SeldaRio.ExpressionEvaluation.Extensions
{
    /// <summary>
    /// Mathematical functions of the expression evaluator, e.g. <c>Round(Sqrt(2), 3)</c>.
    /// </summary>
    public class EvalMath
    {
        public double Pow(double @base, double exponent)
        {
            return Math.Pow(@base, exponent);
        }

        public double Sqrt(double value)
        {
            return Math.Sqrt(value);
        }

        public double Abs(double value)
        {
            return Math.Abs(value);
        }

        /// <summary>
        /// Rounds half away from zero, so Round(2.5, 0) gives 3.
        /// </summary>
        public double Round(double value, int digits)
        {
            return Math.Round(value, digits, MidpointRounding.AwayFromZero);
        }

        public double Min(double value1, double value2)
        {
            return Math.Min(value1, value2);
        }

        public double Max(double value1, double value2)
        {
            return Math.Max(value1, value2);
        }
    }
}
