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

        [Fact]
        public void EvaluatesAgainstTheLastAddedObjectFirst()
        {
            var ev = new ExpressionEvaluator();
            ev.AddEnvironmentFunctions(new Reading());
            var loopItem = (System.Collections.Generic.IDictionary<string, object>)new System.Dynamic.ExpandoObject();
            loopItem.Add("Name", "Tank 2");
            ev.AddEnvironmentFunctions(loopItem);

            Assert.Equal("Tank 2 / 3", ev.Parse("Name + \" / \" + Value(2)").value);
            ev.RemoveEnvironmentFunctions(loopItem);
            Assert.Equal("Tank 1", ev.Parse("Name").value);
        }
    }
}
