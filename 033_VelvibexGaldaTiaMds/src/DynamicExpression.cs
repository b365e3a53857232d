// The old System.Linq.Dynamic library (not served) under the name 033 calls, handing on to the served
// System.Linq.Dynamic.Core package, which parses the same expression language.
using System.Linq.Expressions;

namespace System.Linq.Dynamic
{
    internal static class DynamicExpression
    {
        public static LambdaExpression ParseLambda(ParameterExpression[] parameters, Type resultType, string expression, params object[] values)
        {
            return System.Linq.Dynamic.Core.DynamicExpressionParser.ParseLambda(parameters, resultType, expression, values);
        }
    }
}
