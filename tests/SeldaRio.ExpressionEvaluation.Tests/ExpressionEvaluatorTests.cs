using System;
using System.Data;
using SeldaRio.ExpressionEvaluation;
using Xunit;

namespace SeldaRio.ExpressionEvaluation.Tests
{
    public class ExpressionEvaluatorTests
    {
        public class Reading
        {
            public string Name { get { return "Tank 1"; } }
            public double Value(int no) { return no * 1.5; }
        }

        // The syntax check of the report editor: parse against the exposed objects, evaluate nothing.
        [Fact]
        public void SyntaxCheckAcceptsValidAndReportsInvalidExpression()
        {
            var ev = new ExpressionEvaluator();
            ev.AddEnvironmentFunctions(new Reading());

            ev.Parse("if(Value(2) >= 3 AND NOT false, UCase(Name), \"-\")");

            var syntax = Assert.Throws<SyntaxErrorException>(() => ev.Parse("Round(Value(2), 1"));
            Assert.Contains("end of expression", syntax.Message);
            var unknown = Assert.Throws<EvaluateException>(() => ev.Parse("Value(2) + Missing"));
            Assert.Contains("Missing", unknown.Message);
        }

        public class Setpoint { public double Value { get { return 64; } } }
        public class Parameter
        {
            public double Value { get { return 60; } }
            public string Name { get { return "Mash temperature"; } }
        }

        // A recipe setpoint row exposes the setpoint and then its parameter: the setpoint's value wins.
        [Fact]
        public void NameHeldByTwoObjectsResolvesToTheFirstAdded()
        {
            var ev = new ExpressionEvaluator();
            ev.AddEnvironmentFunctions(new Setpoint());
            ev.AddEnvironmentFunctions(new Parameter());

            Assert.Equal("Mash temperature: 64", ev.Parse("Name + \": \" + Value").value);
        }
    }
}
