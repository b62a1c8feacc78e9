// Stands in for the Operations Manager SDK's common types (query options, traversal depth) and its
// criteria language, matched here on the simple forms the project writes: Prop = 'v', Prop == 'v',
// Prop LIKE '%v%', Prop IS [NOT] NULL, AND and OR.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;

namespace Microsoft.EnterpriseManagement.Common
{
    /// <summary>Options of an object query; the in-memory group reads every object whole.</summary>
    public class ObjectQueryOptions
    {
        public static ObjectQueryOptions Default { get; } = new ObjectQueryOptions();
    }

    /// <summary>How far related objects are followed: the direct children or all descendants.</summary>
    public enum TraversalDepth
    {
        OneLevel,
        Recursive
    }

    /// <summary>Parses a criteria string against the properties of a type into a predicate.</summary>
    internal static class CriteriaParser
    {
        private static readonly Regex Token = new Regex(@"\s*('(?:[^']|'')*'|==|=|[^\s()=<>!']+)");

        public static Func<object, bool> Parse(string criteria, Type type)
        {
            if (criteria == null)
                throw new ArgumentNullException(nameof(criteria));
            var tokens = new List<string>();
            int at = 0;
            for (Match m = Token.Match(criteria); m.Success && m.Index == at; m = m.NextMatch())
            {
                tokens.Add(m.Groups[1].Value);
                at = m.Index + m.Length;
            }
            if (criteria.Substring(at).Trim().Length > 0 || tokens.Count == 0)
                throw new ArgumentException("Invalid criteria: " + criteria);
            int pos = 0;
            Func<object, bool> result = Or(tokens, ref pos, type);
            if (pos != tokens.Count)
                throw new ArgumentException("Invalid criteria: " + criteria);
            return result;
        }

        private static bool Is(List<string> t, int pos, string word) =>
            pos < t.Count && string.Equals(t[pos], word, StringComparison.OrdinalIgnoreCase);

        private static Func<object, bool> Or(List<string> t, ref int pos, Type type)
        {
            Func<object, bool> left = And(t, ref pos, type);
            while (Is(t, pos, "OR"))
            {
                pos++;
                Func<object, bool> l = left, r = And(t, ref pos, type);
                left = o => l(o) || r(o);
            }
            return left;
        }

        private static Func<object, bool> And(List<string> t, ref int pos, Type type)
        {
            Func<object, bool> left = Factor(t, ref pos, type);
            while (Is(t, pos, "AND"))
            {
                pos++;
                Func<object, bool> l = left, r = Factor(t, ref pos, type);
                left = o => l(o) && r(o);
            }
            return left;
        }

        private static Func<object, bool> Factor(List<string> t, ref int pos, Type type)
        {
            if (pos + 2 > t.Count)
                throw new ArgumentException("Invalid criteria: incomplete condition");
            PropertyInfo property = type.GetProperty(t[pos], BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase)
                ?? throw new ArgumentException("Invalid criteria: " + type.Name + " has no property " + t[pos]);
            pos++;
            if (Is(t, pos, "IS"))
            {
                bool not = Is(t, pos + 1, "NOT");
                pos += not ? 2 : 1;
                if (!Is(t, pos++, "NULL"))
                    throw new ArgumentException("Invalid criteria: IS without NULL");
                return o => (property.GetValue(o) == null) != not;
            }
            string op = t[pos++].ToUpperInvariant();
            if (pos >= t.Count)
                throw new ArgumentException("Invalid criteria: missing value");
            string value = Literal(t[pos++]);
            if (op == "LIKE")
            {
                var like = new Regex("^" + Regex.Escape(value).Replace("%", ".*").Replace("_", ".") + "$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
                return o =>
                {
                    object v = property.GetValue(o);
                    return v != null && like.IsMatch(Text(v));
                };
            }
            // Only =, ==, LIKE and IS [NOT] NULL are understood here, and the token pattern has no
            // <, >, !, parentheses or NOT. Criteria using them therefore throw, either here or
            // while tokenizing. The SDK's criteria language supports comparisons such as <, > and
            // <>, NOT, and grouping in parentheses.
            if (op != "=" && op != "==")
                throw new ArgumentException("Invalid criteria: unknown operator " + op);
            return o =>
            {
                object v = property.GetValue(o);
                return v != null && Compare(v, value) == 0;
            };
        }

        private static string Literal(string token) =>
            token.StartsWith("'") ? token.Substring(1, token.Length - 2).Replace("''", "'") : token;

        private static string Text(object v) =>
            v is bool b ? (b ? "1" : "0") : Convert.ToString(v, CultureInfo.InvariantCulture);

        private static int Compare(object v, string value)
        {
            if (v is DateTime d && DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime dv))
                return d.CompareTo(dv);
            string text = Text(v);
            if (decimal.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out decimal a)
                && decimal.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out decimal b))
                return a.CompareTo(b);
            return string.Compare(text, value, StringComparison.OrdinalIgnoreCase);
        }
    }

    /// <summary>A criteria over one type, parsed when it is made (an invalid criteria throws there).</summary>
    public abstract class QueryCriteria<T>
    {
        private readonly Func<object, bool> _match;

        protected QueryCriteria(string criteria)
        {
            _match = CriteriaParser.Parse(criteria, typeof(T));
        }

        internal virtual bool Matches(T item) => _match(item);
    }
}
