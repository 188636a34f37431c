/*
 * Builds the pieces of a generated SQL-style query: an output column expression and a filter
 * condition, each rendered by ToString. Bracketed identifiers have any "]" doubled, and quoted
 * filter values have any single quote doubled. Each rendered piece ends in a space, so pieces can
 * be placed side by side.
 */
using System;
using System.Text;

namespace Agora.Athena.Functions.SQS
{
	class AthenaAgoraQueryOutputItem
	{
		public Engine.csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE ExtractMode;
		public String Key = "";
		public int Multiple;
		public int SortOrder;
		public String ExtendedOptions = "";
		public String TargetCell = "";
		public bool IsReversedSigned;
		public int ScalingType;
		public String ScalingFactor = "";
		public bool IsSegmented;
		public int SegmentOffset;
		public int SegmentLength;
		public String Alias = "";

		private static String EscapeIdentifier(String value)
		{
			return value == null ? null : value.Replace("]", "]]");
		}

		public override String ToString()
		{
			bool aggregateFunction = false;
			StringBuilder sb = new StringBuilder();
			//this is a segment key!
			if (this.IsSegmented)
			{
				// A segmented key uses only the offset and length and ignores extract mode,
				// scaling, sign and aggregation. For example, key Code with offset 3 and length 2
				// gives SUBSTRING([Code],3,2).
				sb.Append("SUBSTRING([" + EscapeIdentifier(this.Key) + "]," + this.SegmentOffset + "," + this.SegmentLength + ")");
			}
			else
			{
				// Extract modes not listed here add no wrapper, so only the key and any scaling
				// are emitted.
				switch (this.ExtractMode)
				{
					case Engine.csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_SUM:
						sb.Append("SUM(");
						aggregateFunction = true;
						break;
					case Engine.csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_SUM:
						sb.Append("SUM( DISTINCT ");
						aggregateFunction = true;
						break;
					case Engine.csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_COUNT:
						sb.Append("COUNT(");
						aggregateFunction = true;
						break;
					case Engine.csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_COUNT:
						sb.Append("COUNT( DISTINCT ");
						aggregateFunction = true;
						break;
					case Engine.csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_AVERAGE:
						sb.Append("AVG(");
						aggregateFunction = true;
						break;
					case Engine.csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_AVERAGE:
						sb.Append("AVG( DISTINCT ");
						aggregateFunction = true;
						break;
					case Engine.csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_MIN:
						sb.Append("MIN(");
						aggregateFunction = true;
						break;
					case Engine.csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_MAX:
						sb.Append("MAX(");
						aggregateFunction = true;
						break;
				}
				// A key starting with "#" is emitted as it stands, with no brackets and no
				// escaping.
				if (this.Key.StartsWith("#")) //if this is a sequence key!
				{
					sb.Append(this.Key);
				}
				else
				{
					sb.Append("[" + EscapeIdentifier(this.Key) + "]");
				}
				// Type 1 places the factor text inside the aggregate and type 2 places it after.
				// With key Amount, IS_SUM and factor "/1000", this gives SUM([Amount]/1000) or
				// SUM([Amount])/1000.
				if (this.ScalingType == 1)
				{
					sb.Append(this.ScalingFactor);
				}
				if (aggregateFunction)
				{
					sb.Append(")");
				}
				if (this.ScalingType == 2)
				{
					sb.Append(this.ScalingFactor);
				}
				if (this.IsReversedSigned)
				{
					// The minus goes at the very start, so it negates the whole expression,
					// aggregate and scaling included.
					sb.Insert(0, "-");
				}
			}

			if (this.Alias.Length > 0)
			{
				// The alias is written between backslash-escaped double quotes, so alias Total
				// gives AS \"Total\".
				sb.Append(" AS \\\"" + this.Alias + "\\\"");
			}

			sb.Append(" ");

			return sb.ToString();
		}
	}

	class AthenaAgoraQueryFilterItem
	{
		public String FilterKey = "";
		public String FilterFrom;
		public String FilterTo = "";
		public bool FilterToUsed = false;

		/// <summary>
		/// FilterFrom has no default value and is always set here. FilterTo is written only when
		/// FilterToUsed is true.
		/// </summary>
		public AthenaAgoraQueryFilterItem(String filterFrom)
		{
			this.FilterFrom = filterFrom;
		}

		private static String EscapeLiteral(String value)
		{
			return value == null ? null : value.Replace("'", "''");
		}

		private static String EscapeIdentifier(String value)
		{
			return value == null ? null : value.Replace("]", "]]");
		}

		public override String ToString()
		{
			if (this.FilterToUsed)
			{
				// A range filter such as key Region from A to M renders as [Region] BETWEEN 'A'
				// AND 'M'.
				return "[" + EscapeIdentifier(this.FilterKey) + "] BETWEEN '" + EscapeLiteral(this.FilterFrom) + "' AND '" + EscapeLiteral(this.FilterTo) + "' ";
			}
			else
			{
				// An equality filter doubles embedded quotes, so From North's renders as [Region]
				// = 'North''s'.
				return "[" + EscapeIdentifier(this.FilterKey) + "] = '" + EscapeLiteral(this.FilterFrom) + "' ";
			}
		}
	}
}
