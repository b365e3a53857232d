using System.Collections.Generic;
using SeldaRio.ExpressionEvaluation.Extensions;

namespace SeldaRio.ExpressionEvaluation
{
    /// <summary>
    /// Evaluates expressions such as <c>Round(Value * 2, 1)</c> or <c>Name + " (" + No + ")"</c>.
    /// A bare name is looked up on the environment objects in the order they were added: a public
    /// method, property or field of the object, or a key when the object is a dictionary
    /// (an ExpandoObject). The function groups EvalConvert, EvalDate, EvalMath and EvalStrings are
    /// always there.
    /// </summary>
    public class ExpressionEvaluator
    {
        private readonly List<object> _EnvironmentFunctionsList = new List<object>();

        public ExpressionEvaluator()
        {
            _EnvironmentFunctionsList.Add(new EvalConvert());
            _EnvironmentFunctionsList.Add(new EvalDate());
            _EnvironmentFunctionsList.Add(new EvalMath());
            _EnvironmentFunctionsList.Add(new EvalStrings());
        }

        /// <summary>
        /// The objects whose members an expression can use, in the order they were added.
        /// </summary>
        public List<object> EnvironmentFunctionsList
        {
            get { return _EnvironmentFunctionsList; }
        }

        public void AddEnvironmentFunctions(object FunctionObject)
        {
            lock (_EnvironmentFunctionsList) _EnvironmentFunctionsList.Add(FunctionObject);
        }

        public void RemoveEnvironmentFunctions(object FunctionObject)
        {
            lock (_EnvironmentFunctionsList) _EnvironmentFunctionsList.Remove(FunctionObject);
        }

        /// <summary>
        /// Parses the expression and binds its names to the environment objects; nothing is
        /// evaluated until <see cref="Core.opCode.value"/> is read. A syntax error throws a
        /// System.Data.SyntaxErrorException, a name that no environment object holds an
        /// EvaluateException.
        /// </summary>
        public Core.opCode Parse(string Expression)
        {
            object[] environment;
            lock (_EnvironmentFunctionsList) environment = _EnvironmentFunctionsList.ToArray();
            return new Eval.Parser(Expression, environment).Parse();
        }
    }
}
