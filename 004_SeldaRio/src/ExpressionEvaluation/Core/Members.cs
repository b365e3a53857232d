/*
 * Resolves a name against an object at run time: Has only asks whether the name exists, and Get
 * reads it. For a string-keyed dictionary the name selects a key. Otherwise public instance and
 * static members are gathered, and exact-case names are preferred over case-insensitive ones. Get
 * first tries methods and parameterised property getters, picking the overload whose parameters
 * best fit the argument values through SelectOverload and Fit, and converts the arguments with
 * ConvertArguments before invoking. Failing that, a plain property or field is read, and any
 * arguments index into its value through Index.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;

namespace SeldaRio.ExpressionEvaluation.Core
{
    /// <summary>
    /// Late binding of names to public members: methods (also VB properties with parameters),
    /// properties, fields, dictionary keys, and indexing of the value that a member returns.
    /// Names match exactly first, then without regard to case.
    /// </summary>
    internal static class Members
    {
        /// <summary>
        /// Public members only, both instance and static; non-public members are never found by
        /// Has, Get or Index.
        /// </summary>
        private const BindingFlags Flags = BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static;

        public static bool Has(object Target, string Name)
        {
            if (Target == null) return false;
            var dictionary = Target as IDictionary<string, object>;
            // A dictionary target is looked up by key only; its own members, such as Count, are
            // not considered.
            if (dictionary != null) return FindKey(dictionary, Name) != null;
            // Has ignores case entirely, so it is true whenever Matching in Get would find at
            // least one member.
            return Target.GetType().GetMembers(Flags).Any(m => IsNamed(m, Name));
        }

        /// <summary>
        /// Arguments is null when the name had no parentheses.
        /// </summary>
        public static object Get(object Target, string Name, object[] Arguments)
        {
            var dictionary = Target as IDictionary<string, object>;
            if (dictionary != null)
            {
                string key = FindKey(dictionary, Name);
                if (key == null) throw new MissingMemberException(string.Format("'{0}' is not defined", Name));
                // Arguments after a dictionary key index into the stored value, e.g. key List with
                // (2) returns the element at index 2 of that list.
                return Index(dictionary[key], Arguments);
            }

            Type type = Target.GetType();
            // Overload selection needs an array, but Index below still receives the original
            // Arguments, so no parentheses and () both return the member's value unindexed.
            object[] args = Arguments ?? new object[0];
            // Exact-case matches shadow case-insensitive ones: with members Count and count, the
            // name count yields only count, while COUNT yields both.
            MemberInfo[] members = Matching(type.GetMembers(Flags), Name);
            if (members.Length == 0) throw new MissingMemberException(string.Format("'{0}' is not a member of '{1}'", Name, type.Name));

            // A method (or a property with parameters) taking exactly these arguments comes first.
            var candidates = new List<MethodBase>();
            foreach (MemberInfo m in members)
            {
                var method = m as MethodInfo;
                // IsSpecialName excludes property accessors and operator methods, so get_X cannot
                // be called by name; properties are handled through PropertyInfo instead.
                if (method != null && !method.IsSpecialName) candidates.Add(method);
                var property = m as PropertyInfo;
                // A property with parameters is invoked through its getter, as if it were a
                // method.
                if (property != null && property.GetIndexParameters().Length > 0 && property.GetGetMethod() != null) candidates.Add(property.GetGetMethod());
            }
            MethodBase best = SelectOverload(candidates, args);
            // Static methods get a null instance; optional trailing parameters without an argument
            // are filled in by ConvertArguments.
            if (best != null) return best.Invoke(best.IsStatic ? null : Target, ConvertArguments(best.GetParameters(), args));

            // Reached only when no method fits; the first readable parameterless property or
            // field, in the order GetMembers returned them, is read, and any arguments then index
            // its value.
            foreach (MemberInfo m in members)
            {
                var property = m as PropertyInfo;
                if (property != null && property.GetIndexParameters().Length == 0 && property.CanRead)
                    return Index(property.GetValue(Target, null), Arguments);
                var field = m as FieldInfo;
                if (field != null) return Index(field.GetValue(Target), Arguments);
            }
            // Reached when the name matched only methods or indexed properties whose parameters do
            // not fit, or properties that cannot be read.
            throw new MissingMethodException(string.Format("'{0}' of '{1}' takes no {2} argument(s) of these types", Name, type.Name, args.Length));
        }

        private static bool IsNamed(MemberInfo Member, string Name)
        {
            // Special-name methods (accessors, operators) are never matched by name.
            if (Member is MethodInfo && ((MethodInfo)Member).IsSpecialName) return false;
            // Constructors, events and nested types are skipped.
            if (!(Member is MethodInfo || Member is PropertyInfo || Member is FieldInfo)) return false;
            return string.Equals(Member.Name, Name, StringComparison.OrdinalIgnoreCase);
        }

        private static MemberInfo[] Matching(MemberInfo[] Members, string Name)
        {
            MemberInfo[] exact = Members.Where(m => IsNamed(m, Name) && m.Name == Name).ToArray();
            return exact.Length > 0 ? exact : Members.Where(m => IsNamed(m, Name)).ToArray();
        }

        private static string FindKey(IDictionary<string, object> Dictionary, string Name)
        {
            // An exact key wins before the case-insensitive scan; among keys differing only in
            // case, the first in the dictionary's enumeration order is returned.
            if (Dictionary.ContainsKey(Name)) return Name;
            return Dictionary.Keys.FirstOrDefault(k => string.Equals(k, Name, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>
        /// Without arguments the value itself; otherwise an element of an array, list, dictionary
        /// or of the type's default (Item) property.
        /// </summary>
        private static object Index(object Value, object[] Arguments)
        {
            if (Arguments == null || Arguments.Length == 0) return Value;
            if (Value == null) throw new NullReferenceException("Cannot index a value that is Nothing");
            var array = Value as Array;
            // Each argument is one dimension of the index, converted to Int32, so a(1, 2) reads
            // row 1, column 2 of a two-dimensional array; a Double 2.5 becomes 2 through Convert's
            // rounding to even.
            if (array != null) return array.GetValue(Arguments.Select(a => Convert.ToInt32(a, CultureInfo.InvariantCulture)).ToArray());
            var text = Value as string;
            // A single index into a text returns the Char at that position.
            if (text != null && Arguments.Length == 1) return text[Convert.ToInt32(Arguments[0], CultureInfo.InvariantCulture)];
            // Indexers are tried before IList, so a type's own indexer overloads, including those
            // with non-integer keys, take precedence.
            var indexers = Value.GetType().GetProperties(Flags).Where(p => p.GetIndexParameters().Length > 0 && p.GetGetMethod() != null).Select(p => (MethodBase)p.GetGetMethod()).ToList();
            MethodBase best = SelectOverload(indexers, Arguments);
            if (best != null) return best.Invoke(Value, ConvertArguments(best.GetParameters(), Arguments));
            var list = Value as IList;
            // Fallback for lists that have no public indexer whose parameters fit.
            if (list != null && Arguments.Length == 1) return list[Convert.ToInt32(Arguments[0], CultureInfo.InvariantCulture)];
            throw new MissingMemberException(string.Format("'{0}' cannot be indexed", Value.GetType().Name));
        }

        /// <summary>
        /// The candidate whose parameters fit the argument values best; null when none fits.
        /// </summary>
        private static MethodBase SelectOverload(IEnumerable<MethodBase> Candidates, object[] Arguments)
        {
            MethodBase best = null;
            int bestScore = -1;
            foreach (MethodBase m in Candidates)
            {
                ParameterInfo[] parameters = m.GetParameters();
                int required = parameters.Count(p => !p.IsOptional);
                // Optional parameters allow a range of argument counts: with (a, optional b), one
                // or two arguments pass; params arrays are not expanded, so extra arguments rule
                // the candidate out.
                if (Arguments.Length < required || Arguments.Length > parameters.Length) continue;
                int score = 0;
                // Scores add up per argument; a single argument that does not fit (-1) stops the
                // loop and rules the candidate out.
                for (int i = 0; i < Arguments.Length && score >= 0; i++)
                {
                    int s = Fit(parameters[i].ParameterType, Arguments[i]);
                    score = s < 0 ? -1 : score + s;
                }
                // Strictly greater, so on equal scores the earlier candidate stays; a candidate
                // with no arguments scores 0 and still beats the initial -1.
                if (score > bestScore)
                {
                    best = m;
                    bestScore = score;
                }
            }
            return best;
        }

        private static int Fit(Type ParameterType, object Argument)
        {
            // Nothing fits any reference or Nullable parameter with 2, but no plain value type.
            if (Argument == null) return !ParameterType.IsValueType || Nullable.GetUnderlyingType(ParameterType) != null ? 2 : -1;
            Type target = Nullable.GetUnderlyingType(ParameterType) ?? ParameterType;
            // Scores: 3 for the same type, 2 for assignable, 1 when a conversion is needed; for an
            // Integer argument, an Int32 parameter scores 3, Object 2, Double 1 and DateTime -1.
            if (target == Argument.GetType()) return 3;
            if (target.IsInstanceOfType(Argument)) return 2;
            // Enum parameters accept any text or number here without checking that the name or
            // value exists; ConvertArguments parses it later.
            if (target.IsEnum && (Argument is string || Operators.IsNumeric(Argument))) return 1;
            // Trial conversion, e.g. '12' fits Int32 with 1 while 'abc' gives -1; the converted
            // value is discarded and the conversion is redone in ConvertArguments.
            if (Argument is IConvertible && typeof(IConvertible).IsAssignableFrom(target))
            {
                try
                {
                    Convert.ChangeType(Argument, target, CultureInfo.InvariantCulture);
                    return 1;
                }
                catch (Exception) { return -1; }
            }
            return -1;
        }

        private static object[] ConvertArguments(ParameterInfo[] Parameters, object[] Arguments)
        {
            var result = new object[Parameters.Length];
            for (int i = 0; i < Parameters.Length; i++)
            {
                // Positions past the given arguments belong to optional parameters, since
                // SelectOverload checked the count, and they receive their declared default.
                if (i >= Arguments.Length) { result[i] = Parameters[i].DefaultValue; continue; }
                object a = Arguments[i];
                Type target = Nullable.GetUnderlyingType(Parameters[i].ParameterType) ?? Parameters[i].ParameterType;
                // Nothing and values already of the parameter type pass unchanged; otherwise enums
                // take a name (case ignored) or a number, and everything else goes through
                // Convert.ChangeType with the invariant culture, as Fit tried.
                if (a == null || target.IsInstanceOfType(a)) result[i] = a;
                else if (target.IsEnum) result[i] = a is string ? Enum.Parse(target, (string)a, true) : Enum.ToObject(target, a);
                else result[i] = Convert.ChangeType(a, target, CultureInfo.InvariantCulture);
            }
            return result;
        }
    }
}
