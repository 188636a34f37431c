// Stand-in for the PMDP provider's filtering: how a parameter's condition compares a row's column value with the
// values given (one value, a range of two or a list).
using System;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;

namespace pmdp
{
    internal static class Conditions
    {
        // Orders nulls first, numbers as numbers, text ordinally.
        public static int Compare(object a, object b)
        {
            if (a == null || b == null) return a == null ? (b == null ? 0 : -1) : 1;
            if (IsNumber(a) && IsNumber(b)) return Convert.ToDecimal(a).CompareTo(Convert.ToDecimal(b));
            if (a is bool && b is bool) return ((bool)a).CompareTo((bool)b);
            return string.CompareOrdinal(Text(a), Text(b));
        }

        private static bool IsNumber(object o)
        {
            return o is int || o is long || o is decimal || o is short || o is byte || o is double || o is float;
        }

        private static string Text(object o)
        {
            return Convert.ToString(o, CultureInfo.InvariantCulture);
        }

        public static bool Match(ExportServiceParameterData p, object value, object[] values)
        {
            string text = value == null ? null : Text(value);
            string first = Text(values[0]);
            switch (p.condition)
            {
                case ExportServiceParameterData_Condition.EQUAL:
                case ExportServiceParameterData_Condition.IN:
                    return values.Any(v => Compare(value, v) == 0);
                case ExportServiceParameterData_Condition.NOT_EQUAL:
                case ExportServiceParameterData_Condition.NOT_IN:
                    return values.All(v => Compare(value, v) != 0);
                case ExportServiceParameterData_Condition.GREATER:
                    return value != null && Compare(value, values[0]) > 0;
                case ExportServiceParameterData_Condition.LESS:
                    return value != null && Compare(value, values[0]) < 0;
                case ExportServiceParameterData_Condition.GREATER_OR_EQUAL:
                    return value != null && Compare(value, values[0]) >= 0;
                case ExportServiceParameterData_Condition.LESS_OR_EQUAL:
                    return value != null && Compare(value, values[0]) <= 0;
                case ExportServiceParameterData_Condition.BETWEEN:
                case ExportServiceParameterData_Condition.NOT_BETWEEN:
                    bool inside = value != null && Compare(value, values[0]) >= 0 && Compare(value, values[values.Length - 1]) <= 0;
                    return p.condition == ExportServiceParameterData_Condition.BETWEEN ? inside : !inside;
                case ExportServiceParameterData_Condition.STARTS_WITH:
                    return text != null && text.StartsWith(first, StringComparison.OrdinalIgnoreCase);
                case ExportServiceParameterData_Condition.NOT_STARTS_WITH:
                    return text == null || !text.StartsWith(first, StringComparison.OrdinalIgnoreCase);
                case ExportServiceParameterData_Condition.ENDS_WITH:
                    return text != null && text.EndsWith(first, StringComparison.OrdinalIgnoreCase);
                case ExportServiceParameterData_Condition.NOT_ENDS_WITH:
                    return text == null || !text.EndsWith(first, StringComparison.OrdinalIgnoreCase);
                case ExportServiceParameterData_Condition.CONTAINS:
                    return text != null && text.IndexOf(first, StringComparison.OrdinalIgnoreCase) >= 0;
                case ExportServiceParameterData_Condition.NOT_CONTAINS:
                    return text == null || text.IndexOf(first, StringComparison.OrdinalIgnoreCase) < 0;
                case ExportServiceParameterData_Condition.LIKE:
                case ExportServiceParameterData_Condition.NOT_LIKE:
                    // SQL pattern: % any text, _ one character.
                    string pattern = "^" + Regex.Escape(first).Replace("%", ".*").Replace("_", ".") + "$";
                    bool like = text != null && Regex.IsMatch(text, pattern, RegexOptions.IgnoreCase);
                    return p.condition == ExportServiceParameterData_Condition.LIKE ? like : !like;
                case ExportServiceParameterData_Condition.IS_NULL:
                    return value == null;
                default:
                    return true;
            }
        }
    }
}
