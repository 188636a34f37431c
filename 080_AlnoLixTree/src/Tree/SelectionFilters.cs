/*
 * Builds SQL where-clause text from column conditions. Each SelectionFilter prefixes its column
 * with DataObjectBase.WC_PREFIX, renders the value as a literal and places the operator between
 * them. SelectionFilters joins the conditions, each in parentheses, with AND.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace AlnoLix.Tree
{
	/// <summary>One condition on a column of a where clause.</summary>
	public class SelectionFilter
	{
		private readonly string m_Column;
		private readonly CompareLogic m_Logic;
		private readonly object m_Value;

		public SelectionFilter(string column, CompareLogic logic, object value)
		{
			m_Column = column;
			m_Logic = logic;
			m_Value = value;
		}

		/// <summary>
		/// Formats with the invariant culture, so 1.5 stays "1.5" under any locale.
		/// </summary>
		private static string Literal(object value)
		{
			if (value is Guid)
				return "'" + ((Guid)value).ToString().ToUpper() + "'";
			if (value is bool)
				return (bool)value ? "1" : "0";
			// For example, a DateTime becomes a quoted text such as '2000-01-02 13:04:05'.
			if (value is DateTime)
				return "'" + ((DateTime)value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + "'";
			// Enums are IFormattable but are excluded here, so they fall through and are written
			// as their quoted name.
			if (value is IFormattable && !(value is Enum))
				return ((IFormattable)value).ToString(null, CultureInfo.InvariantCulture);
			// Doubles embedded quotes, so it's becomes 'it''s'.
			return "'" + Convert.ToString(value, CultureInfo.InvariantCulture).Replace("'", "''") + "'";
		}

		/// <summary>The condition as where clause text; a null value tests for NULL.</summary>
		public override string ToString()
		{
			string col = DataObjectBase.WC_PREFIX + m_Column;
			// A null value ignores the operator, except that NotEqual gives IS NOT NULL and every
			// other logic gives IS NULL.
			if (m_Value == null)
				return col + (m_Logic == CompareLogic.NotEqual ? " IS NOT NULL" : " IS NULL");
			switch (m_Logic)
			{
				case CompareLogic.Less: return col + " < " + Literal(m_Value);
				case CompareLogic.LessOrEqual: return col + " <= " + Literal(m_Value);
				case CompareLogic.Equal: return col + " = " + Literal(m_Value);
				case CompareLogic.GreaterOrEqual: return col + " >= " + Literal(m_Value);
				case CompareLogic.Greater: return col + " > " + Literal(m_Value);
				case CompareLogic.NotEqual: return col + " <> " + Literal(m_Value);
				case CompareLogic.Like: return col + " LIKE " + Literal(m_Value);
				case CompareLogic.NotLike: return col + " NOT LIKE " + Literal(m_Value);
				// The value goes in unquoted and without Literal, so it must already be list text
				// such as 'A','B'.
				case CompareLogic.SelectIn: return col + " IN (" + m_Value + ")";
				// Any CompareLogic value not listed above throws.
				default: throw new ArgumentException("No comparison for " + m_Logic + ".");
			}
		}
	}

	/// <summary>Conditions that all must hold (AND).</summary>
	public class SelectionFilters
	{
		private readonly List<SelectionFilter> m_Filters = new List<SelectionFilter>();

		public void Add(SelectionFilter filter)
		{
			m_Filters.Add(filter);
		}

		public int Count
		{
			get { return m_Filters.Count; }
		}

		public override string ToString()
		{
			StringBuilder sb = new StringBuilder();
			foreach (SelectionFilter f in m_Filters)
			{
				// The separator goes only before the second and later conditions, so two filters
				// give "(a) AND (b)" and no filters give an empty string.
				if (sb.Length > 0)
					sb.Append(" AND ");
				sb.Append('(').Append(f.ToString()).Append(')');
			}
			return sb.ToString();
		}
	}
}
