namespace SeldaRio.ExpressionEvaluation.Core
{
    /// <summary>
    /// One node of a parsed expression. Reading <see cref="value"/> evaluates the node (and its
    /// children) anew each time, against the current state of the bound objects.
    /// </summary>
    public abstract class opCode
    {
        public abstract object value { get; }
    }

    internal sealed class ConstantOp : opCode
    {
        private readonly object _Value;
        public ConstantOp(object Value) { _Value = Value; }
        public override object value { get { return _Value; } }
    }

    /// <summary>
    /// A name (with or without an argument list) bound at parse time to the environment object
    /// that holds it.
    /// </summary>
    internal sealed class NameOp : opCode
    {
        private readonly object _Target;
        private readonly string _Name;
        private readonly opCode[] _Arguments;

        public NameOp(object Target, string Name, opCode[] Arguments)
        {
            _Target = Target;
            _Name = Name;
            _Arguments = Arguments;
        }

        public override object value
        {
            get { return Members.Get(_Target, _Name, Evaluate(_Arguments)); }
        }

        internal static object[] Evaluate(opCode[] Arguments)
        {
            if (Arguments == null) return null;
            var values = new object[Arguments.Length];
            for (int i = 0; i < Arguments.Length; i++) values[i] = Arguments[i].value;
            return values;
        }
    }

    /// <summary>
    /// Member access on a value (a.b or a.b(args)); the member is looked up on the run-time type.
    /// </summary>
    internal sealed class MemberOp : opCode
    {
        private readonly opCode _Target;
        private readonly string _Name;
        private readonly opCode[] _Arguments;

        public MemberOp(opCode Target, string Name, opCode[] Arguments)
        {
            _Target = Target;
            _Name = Name;
            _Arguments = Arguments;
        }

        public override object value
        {
            get
            {
                object target = _Target.value;
                if (target == null) throw new System.NullReferenceException(string.Format("'{0}' was read from a value that is Nothing", _Name));
                return Members.Get(target, _Name, NameOp.Evaluate(_Arguments));
            }
        }
    }

    internal sealed class UnaryOp : opCode
    {
        private readonly string _Operator;
        private readonly opCode _Operand;

        public UnaryOp(string Operator, opCode Operand)
        {
            _Operator = Operator;
            _Operand = Operand;
        }

        public override object value
        {
            get { return _Operator == "not" ? Operators.Not(_Operand.value) : Operators.Negate(_Operand.value); }
        }
    }

    internal sealed class BinaryOp : opCode
    {
        private readonly string _Operator;
        private readonly opCode _Left;
        private readonly opCode _Right;

        public BinaryOp(string Operator, opCode Left, opCode Right)
        {
            _Operator = Operator;
            _Left = Left;
            _Right = Right;
        }

        public override object value
        {
            get
            {
                object left = _Left.value;
                // Boolean AND / OR stop at the left side when it decides the result.
                if (left is bool)
                {
                    if (_Operator == "and" && !(bool)left) return false;
                    if (_Operator == "or" && (bool)left) return true;
                }
                return Operators.Binary(_Operator, left, _Right.value);
            }
        }
    }

    /// <summary>
    /// if(condition, whenTrue, whenFalse): only the chosen value is evaluated. Without values it
    /// gives the condition itself, without whenFalse an empty string.
    /// </summary>
    internal sealed class IfOp : opCode
    {
        private readonly opCode[] _Arguments;

        public IfOp(opCode[] Arguments) { _Arguments = Arguments; }

        public override object value
        {
            get
            {
                bool condition = Operators.ToBoolean(_Arguments[0].value);
                if (_Arguments.Length == 1) return condition;
                if (condition) return _Arguments[1].value;
                return _Arguments.Length > 2 ? _Arguments[2].value : "";
            }
        }
    }
}
