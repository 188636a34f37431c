/*
 * Static helpers for spreadsheet number formats and cell addresses. They detect date codes in a
 * format string, convert between DateTime and serial day numbers for the 1900 and 1904 systems,
 * fit a straight line to a series, and turn A1-style references into numeric rows and columns and
 * back. Reference parsing runs through layered TryResolveCellReference overloads: the sheet-aware
 * ones split off the text before '!', the range overload splits on ':', and the single-cell
 * overload scans characters. Parsed rows and columns come back zero-based, but ResolveColumnName
 * and ToCellReference take a one-based column. IncreaseDecimalPlaces and DecreaseDecimalPlaces
 * split a format into ';' sections and pass each of the first three to a private scanner that adds
 * or removes one decimal digit.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Agora.Common.ExcelNumberFormat
{
	public class ExcelFunctions
	{
		/// <summary>
		/// Letters that mark a date or time code once quoted text and non-time brackets are gone;
		/// they are matched after lowercasing, so 'D' and 'Y' count too.
		/// </summary>
		public static char[] DateFormatChars = { 'm', 'y', 'd', 'h', 's' };

		public static bool IsDateFormatted(string format)
		{
			// Works on a lowercased copy; double-quoted literals, then single-quoted ones, are cut
			// out so text like "Total" cannot supply a date letter.
			string workFormat = format.ToLower();

			int quotePos = workFormat.IndexOf('"');
			while (quotePos != -1)
			{
				workFormat = workFormat.Remove(quotePos, workFormat.IndexOf('"', quotePos + 1) - quotePos + 1);
				quotePos = workFormat.IndexOf('"');
			}

			quotePos = workFormat.IndexOf('\'');
			while (quotePos != -1)
			{
				workFormat = workFormat.Remove(quotePos, workFormat.IndexOf('\'', quotePos + 1) - quotePos + 1);
				quotePos = workFormat.IndexOf('\'');
			}


			// Bracketed codes such as colours are stripped too, except elapsed-time codes like [h].
			int bracketPos = workFormat.IndexOf('[');
			// A bracket holding only h, m and s, such as [h] or [mm], is kept and skipped.
			// Anything else, like [red], is removed, because the 'd' in red would otherwise read
			// as a date code. An unclosed '[' ends the scan.
			while (bracketPos != -1)
			{
				int bracketEnd = workFormat.IndexOf(']', bracketPos + 1);
				if (bracketEnd == -1)
					break;
				string bracketText = workFormat.Substring(bracketPos + 1, bracketEnd - bracketPos - 1);
				if (bracketText.Length > 0 && bracketText.Trim('h', 'm', 's').Length == 0)
					bracketPos = workFormat.IndexOf('[', bracketEnd + 1);
				else
				{
					workFormat = workFormat.Remove(bracketPos, bracketEnd - bracketPos + 1);
					// Searches again from the same index because the removal shifted the later
					// text left.
					bracketPos = workFormat.IndexOf('[', bracketPos);
				}
			}

			// Example: "[Red]0.00" leaves "0.00" and gives false; "[h]:mm" keeps its letters and
			// gives true.
			return workFormat.IndexOfAny(DateFormatChars) != -1;
		}

		public static double GetDateAsDouble(DateTime dt, bool Is1904)
		{
			// Returns fractional days since 1 Jan 1904, or days since 1 Jan 1900 plus 2, so 1 Mar
			// 1900 (59 days on) gives 61; GetDoubleAsDate subtracts the same 2 to invert it.
			if (Is1904)
				return new TimeSpan(dt.Ticks - new DateTime(1904, 1, 1).Ticks).TotalDays;
			else
				return new TimeSpan(dt.Ticks - new DateTime(1900, 1, 1).Ticks).TotalDays + 2;
		}

		public static DateTime GetDoubleAsDate(double value, bool Is1904)
		{
			if (Is1904)
				return new DateTime(1904, 1, 1).AddDays(value);
			else
				return new DateTime(1900, 1, 1).AddDays(value - 2);
		}

		public static void ResolveLineOfBestFit(List<double> values, out double m, out double b)
		{
			// Least-squares fit of the values against x = 1..Count, giving slope m and intercept
			// b. Example: {2, 4, 6} gives sums 28, 6, 12 and 14, so m = (84 - 72) / 6 = 2 and b =
			// (168 - 168) / 6 = 0.
			double sum_xiYi = 0, sum_xi = 0, sum_Yi = 0, sum_xi2 = 0;

			for (int xi = 1; xi <= values.Count; xi++)
			{
				sum_xiYi += xi * values[xi - 1];
				sum_xi += xi;
				sum_Yi += values[xi - 1];
				sum_xi2 += xi * xi;
			}

			m = (values.Count * sum_xiYi - sum_xi * sum_Yi) /
				(values.Count * sum_xi2 - sum_xi * sum_xi);
			// With a single value both numerator and denominator are zero, so the NaN result falls
			// back to slope 1 and intercept values[0].
			if (double.IsNaN(m))
				m = 1;

			b = (sum_Yi * sum_xi2 - sum_xi * sum_xiYi) /
				(values.Count * sum_xi2 - sum_xi * sum_xi);
			if (double.IsNaN(b))
				b = values[0];
		}

		/// <summary>
		/// The row is appended as given; the column is one-based.
		/// </summary>
		public static string ToCellReference(int row, int column)
		{
			return ResolveColumnName(column) + row;
		}

		public static string ToCellReference(int row, int column, int row2, int column2)
		{
			// A range covering one cell collapses to a single reference: (3, 2, 3, 2) gives "B3",
			// while (1, 1, 3, 2) gives "A1:B3".
			if (row == row2 && column == column2)
				return ResolveColumnName(column) + row;
			else
				return ResolveColumnName(column) + row + ":" + ResolveColumnName(column2) + row2;
		}

		public static string ResolveColumnName(int column)
		{
			string colResult = "";
			while (true)
			{
				// Builds the letters right to left from a one-based column. For 28, (27 % 26) + 1
				// + 64 = 66 gives 'B', then column becomes 27 / 26 = 1, which gives 'A', so the
				// result is "AB"; 52 gives "AZ". Subtracting 1 before each step keeps 26 as 'Z'
				// instead of rolling over.
				colResult = (char)(((column - 1) % 26) + 1 + 64) + colResult;
				if (column > 26)
					column = (column - 1) / 26;
				else
					break;
			}
			return colResult;
		}

		public static bool IsValidCellReference(string reference, int maxRow, int maxColumn)
		{
			int row1;
			int row2;
			int column1;
			int column2;

			bool row1Locked;
			bool row2Locked;
			bool column1Locked;
			bool column2Locked;

			// A leading quote means a quoted sheet name, so the sheet-aware overload is used; that
			// overload throws when no '!' follows.
			if (reference.StartsWith("'"))
			{
				string sheetName;

				if (!TryResolveCellReference(reference, out sheetName, out row1, out column1, out row2, out column2, out row1Locked, out column1Locked, out row2Locked, out column2Locked))
					return false;
			}
			else
				if (!TryResolveCellReference(reference, out row1, out column1, out row2, out column2, out row1Locked, out column1Locked, out row2Locked, out column2Locked))
					return false;

			// Bounds are checked against the zero-based results; whole-row or whole-column parts
			// come back as -1 and so always pass.
			if (row1 > maxRow || row2 > maxRow)
				return false;

			if (column1 > maxColumn || column2 > maxColumn)
				return false;

			return true;
		}

		public static bool TryResolveCellReference(string cellReference, out int row1, out int col1, out int row2, out int col2)
		{
			bool row1Locked;
			bool row2Locked;
			bool col1Locked;
			bool col2Locked;

			return TryResolveCellReference(cellReference, out row1, out col1, out row2, out col2, out row1Locked, out row2Locked, out col1Locked, out col2Locked);
		}

		public static bool TryResolveCellReference(string cellReference, out string sheetName, out int row1, out int col1, out int row2, out int col2)
		{
			// Unlike the ten-output overload, a missing '!' is allowed here and gives an empty
			// sheet name.
			int index = cellReference.IndexOf('!');
			bool row1Locked;
			bool row2Locked;
			bool col1Locked;
			bool col2Locked;


			string c = cellReference;
			if (index != -1)
			{
				string _sheetName = cellReference.Substring(0, index);
				// Surrounding single quotes are removed, so "'My Sheet'!A1" gives the sheet "My
				// Sheet".
				if (_sheetName.StartsWith("'") && _sheetName.EndsWith("'"))
					_sheetName = _sheetName.Substring(1, _sheetName.Length - 2);

				sheetName = _sheetName;
				c = cellReference.Substring(index + 1);
			}
			else
				sheetName = "";

			return TryResolveCellReference(c, out row1, out col1, out row2, out col2, out row1Locked, out row2Locked, out col1Locked, out col2Locked);
		}

		public static bool TryResolveCellReference(string cellReference, out string sheetName, out int row1, out int column1, out int row2, out int column2, out bool row1Locked, out bool col1Locked, out bool row2Locked, out bool col2Locked)
		{
			// This overload requires a sheet prefix and throws when there is none.
			if (cellReference.IndexOf('!') == -1)
				throw new Exception("Invalid Cell Reference " + cellReference);

			string _sheetName = cellReference.Substring(0, cellReference.IndexOf('!'));
			if(_sheetName.StartsWith("'") && _sheetName.EndsWith("'"))
				_sheetName = _sheetName.Substring(1, _sheetName.Length-2);

			sheetName = _sheetName;

			return TryResolveCellReference(cellReference.Substring(cellReference.IndexOf('!') + 1), out row1, out column1, out row2, out column2, out row1Locked, out col1Locked, out row2Locked, out col2Locked);
		}
		public static bool TryResolveCellReference(string cellReference, out int row1, out int column1, out int row2, out int column2, out bool row1Locked, out bool col1Locked, out bool row2Locked, out bool col2Locked)
		{
			// The text is uppercased, and an outer pair of braces and a leading '=' are removed
			// before parsing.
			string cellRef = cellReference.ToUpper();

			if (cellRef.StartsWith("{") && cellRef.EndsWith("}"))
				cellRef = cellRef.Substring(1, cellRef.Length - 2);

            if (cellRef.StartsWith("="))
                cellRef = cellRef.Substring(1);

			row1Locked = false;
			row2Locked = false;
			col1Locked = false;
			col2Locked = false;

			row1 = 0;
			row2 = 0;
			column1 = 0;
			column2 = 0;

			int rowResult = 0;
			int columnResult = 0;

			bool currRowLock;
			bool currColumnLock;

			// Without ':' the text must be a full cell with both letters and digits; its row and
			// column fill both corners.
			if (cellRef.IndexOf(":") == -1)
			{
				if (TryResolveCellReference(cellRef, out rowResult, out columnResult, out currRowLock, out currColumnLock, false))
				{
					row1 = rowResult;
					row2 = rowResult;
					row1Locked = currRowLock;
					row2Locked = currRowLock;

					column1 = columnResult;
					column2 = columnResult;
					col1Locked = currColumnLock;
					col2Locked = currColumnLock;

					return true;
				}
				else
					return false;
			}

			//Calc 1,1
			if (!TryResolveCellReference(cellRef.Substring(0, cellRef.IndexOf(":")), out rowResult, out columnResult, out currRowLock, out currColumnLock, true))
				return false;
			// Range halves may be whole rows or whole columns, so "A:C" parses with both rows at
			// -1. Example: "$B$3:D10" gives row1 2 and column1 1, both locked, then row2 9 and
			// column2 3.
			row1 = rowResult;
			column1 = columnResult;
			row1Locked = currRowLock;
			col1Locked = currColumnLock;
			//Calc 2,2
			if (!TryResolveCellReference(cellRef.Substring(cellRef.IndexOf(":") + 1), out rowResult, out columnResult, out currRowLock, out currColumnLock, true))
				return false;
			row2 = rowResult;
			column2 = columnResult;
			row2Locked = currRowLock;
			col2Locked = currColumnLock;

			return true;
		}

		public static bool TryResolveCellReference(string cellReference, out int row, out int column, out bool rowLocked, out bool colLocked, bool allowFullRowColumn)
		{
			string cellRef = cellReference.ToUpper();

			if (cellRef.StartsWith("{") && cellRef.EndsWith("}"))
				cellRef = cellRef.Substring(1, cellRef.Length - 2);

			rowLocked = false;
			colLocked = false;

			row = 0;
			column = 0;

			if (cellRef.StartsWith("="))
				cellRef = cellRef.Substring(1);

			string rowRef = "";
			string columnRef = "";

			int test;

			// Scans one character at a time. A '$' locks the column when no letter has been seen
			// yet and the row otherwise; digits build the row and letters build the column. A
			// letter after a digit, or any other character such as '!' or a space, fails.
			for (int i=0;i<cellRef.Length;i++)
			{
				if (cellRef[i] == '$')
				{
					if (columnRef.Length == 0)
						colLocked = true;
					else
						rowLocked = true;
				}
				else
					if (int.TryParse("" + cellRef[i], out test))
						rowRef += cellRef[i];
					else
						if (cellRef[i] >= 'A' && cellRef[i] <= 'Z')
						{
							if (rowRef.Length > 0)
								return false;

							columnRef += cellRef[i];
						}
						else
							return false;
			}

			// An empty part is accepted only when allowFullRowColumn is set, and it is then
			// reported as -1; rows are returned zero-based, so "A1" gives row 0.
			if (rowRef.Length == 0)
			{
				if (allowFullRowColumn)
					row = -1;
				else
					return false;
			}
			else
				row = int.Parse(rowRef) - 1;

			if (columnRef.Length == 0)
			{
				if (allowFullRowColumn)
					column = -1;
				else
					return false;
			}
			else
			{
				// Reads the letters in base 26 with A as 1, then subtracts 1: "AB" gives 2 + 26 =
				// 28, so column 27.
				int currRef = 0;
				int powerCount = 0;
					for (int i=columnRef.Length - 1;i>=0;i --)
					{
						currRef += (int)Math.Pow(26, powerCount) * (columnRef[i] - 65 + 1);
						powerCount++;
					}
					column = currRef - 1;
			}

			return true;
		}

		#region Number Formatting
		/// <summary>
		/// Adds one decimal digit to a single format section. Text before the first '#' or '0' is
		/// copied as is. After the decimal point, each '0' or '#' records whether the last decimal
		/// is a hash, and the new digit copies that kind. Commas before the point are held back and
		/// written after the next character, so a scaling comma stays after the new digit: "0,,"
		/// becomes "0.0,," while "#,##0" becomes "#,##0.0".
		/// </summary>
		private static string incrementDP(string partialNumberFormat)
		{
			bool foundSymbol = false;
			bool foundDP = false;
			bool endHashes = false;
			bool doneInsert = false;
			string pendingCommas = "";

			StringBuilder formatStr = new StringBuilder();

			foreach (char c in partialNumberFormat.ToCharArray())
			{
				if (doneInsert)
				{
					formatStr.Append(c);
					continue;
				}
				else
				{
					if (foundSymbol)
					{
						switch (c)
						{
							case '0':
								if (foundDP)
									endHashes = false;
								break;
							case '#':
								if (foundDP)
									endHashes = true;
								break;
							case '.':
								// A second point ends the number, so the new digit is placed
								// before it.
								if (foundDP)
								{
									if (endHashes)
										formatStr.Append("#");
									else
										formatStr.Append("0");

									doneInsert = true;
								}
								else
									foundDP = true;
								break;
							case ',':
								if (!foundDP)
								{
									pendingCommas += c;
									continue;
								}
								goto default;
							case '/':
							// The first other character, such as '%', ends the number: the point
							// (if absent) and the digit go in before it, so "0%" becomes "0.0%".
							default:
								if (!foundDP)
								{
									formatStr.Append(".");
								}

								if (endHashes)
									formatStr.Append("#");
								else
									formatStr.Append("0");

								doneInsert = true;
								break;

						}

						formatStr.Append(pendingCommas);
						pendingCommas = "";
						formatStr.Append(c);
						continue;
					}
					else
					{
						if (c == '#' || c == '0')
							foundSymbol = true;

						formatStr.Append(c);
					}

				}
			}

			// When the section ends inside the number, the digit is appended at the end; a section
			// with no '#' or '0' comes back unchanged.
			if (!doneInsert)
			{
				if (foundSymbol)
				{
					if (!foundDP)
						formatStr.Append(".");

					if (endHashes)
						formatStr.Append("#");
					else
						formatStr.Append("0");

					formatStr.Append(pendingCommas);
					doneInsert = true;
				}

			}

			return formatStr.ToString();
		}

		/// <summary>
		/// Removes the last decimal digit of a section's first number. After the point, the point
		/// itself and then each digit are held in startHashes, and the earlier held text is written
		/// only when the next digit arrives. So the last held digit is dropped when the number
		/// ends, and if it was the only decimal the point goes too. Example: "0.00" gives "0.0",
		/// "0.0" gives "0", and "0.00%" gives "0.0%"; a number with no point is unchanged.
		/// </summary>
		private static string decrementDP(string partialNumberFormat)
		{
			bool foundSymbol = false;
			bool foundDP = false;
			bool nextSymbol = false;
			bool doneChange = false;

			string startHashes = "";

			StringBuilder formatStr = new StringBuilder();

			foreach (char c in partialNumberFormat.ToCharArray())
			{
				if (doneChange)
				{
					formatStr.Append(c);
					continue;
				}
				else
				{
					if (foundSymbol)
					{
						switch (c)
						{
							case '#':
							case '0':
								if (foundDP)
								{
									if (nextSymbol)
									{
										startHashes += c;
										nextSymbol = false;
									}
									else
									{
										formatStr.Append(startHashes);
										startHashes = c.ToString();
									}

								}
								else
									formatStr.Append(c);
								break;
							case '.':
								if (foundDP)
								{
									formatStr.Append(c);
									doneChange = true;
								}
								else
								{
									foundDP = true;
									nextSymbol = true;
									startHashes = c.ToString();
								}

								break;
							case ',':
								if (!foundDP)
								{
									formatStr.Append(c);
									break;
								}
								goto default;
							case '/':
							default:
								formatStr.Append(c);
								doneChange = true;

								break;

						}
					}
					else
					{
						if (c == '#' || c == '0')
							foundSymbol = true;

						formatStr.Append(c);
					}

				}
			}

			return formatStr.ToString();
		}

        public static string IncreaseDecimalPlaces(string numberFormat)
        {
			StringBuilder result = new StringBuilder();

			// Splits into at most four sections, and any further ';' stays inside the fourth. The
			// first three sections each get one more decimal, and the fourth is copied unchanged.
			// GetUpperBound(0) is the section count minus one.
			string[] sections = numberFormat.Split(";".ToCharArray(), 4);

			result.Append(incrementDP(sections[0]));

			if (sections.GetUpperBound(0) > 0)
			{
				result.Append(";");
				result.Append(incrementDP(sections[1]));
			}

			if (sections.GetUpperBound(0) > 1)
			{
				result.Append(";");
				result.Append(incrementDP(sections[2]));
			}

			if (sections.GetUpperBound(0) > 2)
			{
				result.Append(";");
				result.Append(sections[3]);
			}

			return result.ToString();

        }

        public static string DecreaseDecimalPlaces(string numberFormat)
        {
			StringBuilder result = new StringBuilder();

			// Uses the same sectioning as IncreaseDecimalPlaces, with one decimal removed from
			// each of the first three sections.
			string[] sections = numberFormat.Split(";".ToCharArray(), 4);

			result.Append(decrementDP(sections[0]));

			if (sections.GetUpperBound(0) > 0)
			{
				result.Append(";");
				result.Append(decrementDP(sections[1]));
			}

			if (sections.GetUpperBound(0) > 1)
			{
				result.Append(";");
				result.Append(decrementDP(sections[2]));
			}

			if (sections.GetUpperBound(0) > 2)
			{
				result.Append(";");
				result.Append(sections[3]);
			}

			return result.ToString();
        }

		#endregion
	}
}
