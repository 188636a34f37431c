/*
 * Implements the SQSREPORT sheet function. It takes a query string and up to three flags, logs on
 * to an engine connection, and sends the query with the UDO blocks stored in the cell's settings
 * placed in front of it. The result set is written into the sheet from the formula cell down and
 * right: an optional header row, an optional caption row, paged data rows, and an optional totals
 * row built from SubTotal formulas. The formula cell returns the first value it would have shown.
 * The block is then styled, its size is saved in AthenaFunctionSQSReportSettings on the cell, and
 * that saved size lets a later clean-up blank the cells that were written.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Text;
using System.Collections.Generic;
using Agora.Athena.Connections;
using Agora.Athena.Datasources;
using Agora.Athena.Formatting;
using Agora.Athena.Functions.SQS.SQSStyles;
using Agora.Athena.Perf;
using Agora.Common.Calculon;
using Agora.Common.ExcelNumberFormat;
using Agora.Engine;
using Agora.Gateway;

namespace Agora.Athena.Functions.SQS
{
	public class AthenaFunctionSQSReport : FunctionBase
	{
		private const string _functionName = "SQSREPORT";
		/// <summary>
		/// When true, each evaluation builds a timing log and writes it as one quoted string into
		/// the cell at _outputRow, _outputColumn. Being static, these settings apply to every
		/// report instance.
		/// </summary>
		public static bool _ouputLogToCell = false;
		public static int _outputRow;
		public static int _outputColumn;

		private AthenaCell _cell;
		/// <summary>
		/// Number doubles as a marker meaning the formula cell's own value has not been chosen yet.
		/// The first header, caption or data value claims it and switches the type.
		/// </summary>
		private Identities _rtnType = Identities.Number;

		/// <summary>
		/// Checks parameters at construction. A count outside 1 to 4 throws at once, while
		/// collection or wrongly typed parameters are only reported through providers.AddException.
		/// Parameter 1 may be a string or a number, and the others a boolean or a number.
		/// </summary>
		public AthenaFunctionSQSReport(string parameters,ReferenceProviderList providers, AthenaCell cell) 
		{
			this.ResolveParameters(parameters, providers);

			_cell = cell;
			// The handler removes earlier output when the cell's formula changes, and then
			// unsubscribes itself.
			_cell.AthenaCellCleanUp += new AthenaCellCleanUpHandler(_cell_AthenaCellCleanUp);

			if (Parameters.Count < 1 || Parameters.Count > 4)
				throw new InvalidFunctionParameterException(_functionName, "Requires between 1 and 4 parameters.");

			for(int index = 0; index < Parameters.Count; index++)
			{
				if (Parameters[index].IsCollection)
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (index + 1) + ")"));

				switch(index)
				{
					case 0:
						if (Parameters[index].ReturnType != Identities.String && Parameters[index].ReturnType != Identities.Number)
							providers.AddException(new InvalidFunctionParameterException(_functionName,"Only the following data types are supported: string (Parameter " + (index + 1) + ")"));
						break;
					default:
						if (Parameters[index].ReturnType != Identities.Boolean && Parameters[index].ReturnType != Identities.Number)
							providers.AddException(new InvalidFunctionParameterException(_functionName,"Only the following data types are supported: boolean (Parameter " + (index + 1) + ")"));
						break;
				}
			}
		}

		/// <summary>
		/// Receives the cell's new formula. If settings were stored, the previously written block
		/// is blanked. The binary data is dropped only when the new formula no longer starts with
		/// "=sqsreport(" (case-insensitive), so re-entering the function keeps its UDOs and style.
		/// </summary>
		private void _cell_AthenaCellCleanUp(string newFormula)
		{
			AthenaFunctionSQSReportSettings settings = new AthenaFunctionSQSReportSettings();

			if (_cell.Retreive(settings))
			{
				CleanUpExistingData(settings);

				if (!newFormula.ToLower().StartsWith("=sqsreport("))
					_cell.ClearBinaryData();
			}

			_cell.AthenaCellCleanUp -= new AthenaCellCleanUpHandler(_cell_AthenaCellCleanUp);
		}

		/// <summary>
		/// Blanks the stored RowCount × ColumnCount block relative to the formula cell, except
		/// offset (0,0). That cell is the formula cell itself.
		/// </summary>
		private void CleanUpExistingData(AthenaFunctionSQSReportSettings settings)
		{
			for (int r = 0; r < settings.RowCount; r++)
			{
				for (int c = 0; c < settings.ColumnCount; c++)
				{
					if (r == 0 && c == 0)
						continue;
					
					_cell.Sheet.SetFormulaAt(_cell.Row + r, _cell.Column + c, "");
				}
			}
		}

		public override string Display()
		{
			return DisplayFunction(_functionName);
		}

		/// <summary>
		/// Runs the query and lays out the whole report as a side effect of evaluation, then
		/// returns the value shown in the formula cell.
		/// </summary>
		public override object ToValue()
		{
			object rtnValue;
			bool outputHeaders = true;
			bool outputCaptions = true;
			bool outputTotals = true;
			string sqlQuery;

			AthenaFunctionSQSReportSettings settings = new AthenaFunctionSQSReportSettings();

			// The result is ignored. With nothing stored, the settings keep their defaults: zero
			// size, no UDOs and no style.
			_cell.Retreive(settings);
			
			// The query is taken from a string parameter. A number-typed parameter is accepted
			// only if its ReturnType reports String after ToValue; every other case throws.
			switch(Parameters[0].ReturnType)
			{
				case Identities.String:
					sqlQuery = Parameters[0].ToStringValue();
					break;
				case Identities.Number :
					object val1 = Parameters[0].ToValue();

					if (Parameters[0].ReturnType == Identities.String)
						sqlQuery = (string) val1;
					else
						throw new InvalidFunctionParameterException(_functionName,"Only the following data types are supported: string (Parameter 1)");
					break;
				default :
					throw new InvalidFunctionParameterException(_functionName,"Only the following data types are supported: string (Parameter 1)");
			}

			// Flags 2 to 4 default to true when omitted. Each must end up boolean, following the
			// same pattern as the query parameter.
			if (Parameters.Count > 1)
			{
				switch (Parameters[1].ReturnType)
				{
					case Identities.Boolean :
						outputHeaders = Parameters[1].ToBooleanValue();
						break;
					case Identities.Number :
						object val1 = Parameters[1].ToValue();

						if (Parameters[1].ReturnType == Identities.Boolean)
							outputHeaders = (bool)val1;
						else
							throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter 2)");
						break;
					default :
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter 2)");
				}
			}

			if (Parameters.Count > 2)
			{
				switch (Parameters[2].ReturnType)
				{
					case Identities.Boolean :
						outputCaptions = Parameters[2].ToBooleanValue();
						break;
					case Identities.Number :
						object val1 = Parameters[2].ToValue();

						if (Parameters[2].ReturnType == Identities.Boolean)
							outputCaptions = (bool)val1;
						else
							throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter 3)");
						break;
					default :
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter 3)");
				}
			}
			
			if (Parameters.Count > 3)
			{
				switch(Parameters[3].ReturnType)
				{
					case Identities.Boolean :
						outputTotals = Parameters[3].ToBooleanValue();
						break;
					case Identities.Number :
						object val1 = Parameters[3].ToValue();

						if (Parameters[3].ReturnType == Identities.Boolean)
							outputTotals = (bool)val1;
						else
							throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter 4)");
						break;
					default :
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter 4)");
				}			
			}
		
			AthenaAgoraEngineConnection connection = null;
			StringBuilder outputLog = new StringBuilder();
			long startTime = 0;
			long totalStartTime = 0;

			// Timestamps are taken only when logging is on. Otherwise they stay 0 and ToTime is
			// never called.
			if (_ouputLogToCell)
			{
				outputLog.AppendLine("Starting SQS Report For Cell " + _cell.ToString());
				totalStartTime = Stopwatch.GetTimestamp();
				startTime = Stopwatch.GetTimestamp();
			}

			AthenaPerformance.Increment("Agora.Athena","SQS Requests");


			try
			{
				rtnValue = "";

				// hrow is the next sheet row to write and advances past each section, while hcol
				// stays at the formula cell's column. hrow2, hrow3 and trow record the header,
				// caption and totals rows, with -1 meaning not written. orow holds the first data
				// row as a one-based number for the SubTotal ranges.
				int hrow = _cell.Row;
				int hcol = _cell.Column;

				int orow=-1;
				int hrow2= -1;
				int hrow3 = -1;
				int trow=-1;

				// The connection is looked up by the sheet's SQS user name and handed back in the
				// finally block whatever the outcome. That includes a failed connect or logon.
				connection = AthenaConnectionManager.Instance.GetEngineConnection(_cell.Sheet.SQSCacheProvider.SQSUserName);

				if (!connection.Connect())
				{
					AthenaPerformance.Increment("Agora.Athena","SQS Failed Queries");
					throw new Exception(connection.ConnectionError);
				}

				if (!connection.Logon(_cell.Sheet.SQSCacheProvider.SQSUserName,_cell.Sheet.SQSCacheProvider.SQSPassword))
				{
					AthenaPerformance.Increment("Agora.Athena","SQS Failed Queries");
					throw new Exception(connection.LogonError + " - " + connection.LogonDevError);
				}

				if (_ouputLogToCell)
				{
					outputLog.AppendLine("Time to Get Connection And Log on = " + ToTime(startTime));
					startTime = Stopwatch.GetTimestamp();
				}

				csDtoRecordSet rs = null;

				StringBuilder sb = new StringBuilder();

				// Every stored UDO block is written before the query text. The dictionary's
				// enumeration order decides their order.
				IEnumerator<AthenaFormulaSQSUDO> udoEnumerator = settings.UDOs.Values.GetEnumerator();
				
				while (udoEnumerator.MoveNext())
					udoEnumerator.Current.ToBuffer(sb,_cell);

				sb.Append(sqlQuery);
				// Escaped quotes \" become plain quotes and "{Cm}" becomes a comma, across both
				// the UDO blocks and the query.
				sb.Replace("\\\"", @"""");
				sb.Replace("{Cm}",",");
				
				// rs is filled by reference with the first page of results.
				csDtoQueryFeedBackList qfl = connection.Engine.Fenteno.Query.ExecuteSQL(sb.ToString(),ref rs);

				if (_ouputLogToCell)
				{
					outputLog.AppendLine("Time to Get results from SQS = " + ToTime(startTime));
					startTime = Stopwatch.GetTimestamp();
				}

				if (qfl == null)
				{
					AthenaPerformance.Increment("Agora.Athena","SQS Failed Queries");
					throw new Exception("Failed To Execute Query ");
				}
				
				// Any feedback item counts as an error. All user and developer messages are joined
				// one per line into the thrown exception.
				if (qfl.Item != null)
				{
					StringBuilder errorBuilder = new StringBuilder();
					
					for (int index = 0; index < qfl.Item.Length; index++)
						errorBuilder.AppendLine(qfl.Item[index].UserMessage + " - " + qfl.Item[index].DeveloperMessage);
					
					throw new Exception(errorBuilder.ToString());
				}

				// Resets the marker so that the first output below claims the formula cell's
				// value.
				_rtnType = Identities.Number;
				AthenaPerformance.Increment("Agora.Athena","SQS Successful Queries");

				// The header row sits on the formula cell's own row. The column-0 header becomes
				// the return value rather than being written, because that cell holds the formula.
				// Null headers are written as empty strings.
				if (outputHeaders)
				{
					_cell.Sheet.EnsureSize(hrow + 1,hcol + rs.ColumnCount + 1);

					for (int col = 0; col < rs.ColumnCount; col++)
					{
						if (_rtnType == Identities.Number && col == 0)
						{
							rtnValue = rs.Columns.Item[0].Header;			
							_rtnType = Identities.String;
						}
						else
							_cell.Sheet.SetFormulaAt(hrow,hcol + col,rs.Columns.Item[col].Header == null ? "" : rs.Columns.Item[col].Header, rs.Columns.Item[col].Header == null ? "" : rs.Columns.Item[col].Header);
					}

					hrow2 = hrow;
					hrow = hrow + 1;

					if (_ouputLogToCell)
					{
						outputLog.AppendLine("Time to Output Headers = " + ToTime(startTime));
						startTime = Stopwatch.GetTimestamp();
					}
				}

				// Captions are column descriptions on the following row. If headers were off,
				// column 0's caption becomes the return value instead.
				if (outputCaptions)
				{
					_cell.Sheet.EnsureSize(hrow + 1,hcol + rs.ColumnCount + 1);
					
					for (int col = 0; col < rs.ColumnCount; col++)
					{
						if (_rtnType == Identities.Number && col == 0)
						{
							rtnValue = rs.Columns.Item[0].Description;			
							_rtnType = Identities.String;
						}
						else
							_cell.Sheet.SetFormulaAt(hrow, hcol + col, rs.Columns.Item[col].Description, rs.Columns.Item[col].Description);
					}

					hrow3 = hrow;
					hrow = hrow + 1;

					if (_ouputLogToCell)
					{
						outputLog.AppendLine("Time to Output Captions = " + ToTime(startTime));
						startTime = Stopwatch.GetTimestamp();
					}
				}

				// For example, with the formula at zero-based row 4 and both header rows on, hrow
				// is 6. orow is then 7, the one-based number of sheet row 6.
				orow = hrow + 1;

				if (rs.Item != null)
				{
					// With both header rows off, the first data value is returned, and the return
					// type follows the first column's data type.
					if (_rtnType == Identities.Number)
					{
						rtnValue = rs.Item[0].Value[0];			
						_rtnType = AthenaAgoraQueryConvertor.ToReturnType(rs.Columns.Item[0].DataType);
					}

					long innerStartTime = Stopwatch.GetTimestamp();

					// Each pass grows the sheet, writes one page, and advances hrow. It then
					// fetches the next page until the engine reports LastPage.
					while(true)
					{
						_cell.Sheet.EnsureSize(hrow + rs.Item.Length,hcol + rs.ColumnCount + 1);

						if (_ouputLogToCell)
						{
							outputLog.AppendLine("Time to Ensure Size = " + ToTime(innerStartTime));
							innerStartTime = Stopwatch.GetTimestamp();
						}

						for (int row = 0; row < rs.Item.Length; row++)
						{
							for(int col = 0; col < rs.ColumnCount; col++)
							{
								// This skips only the formula cell, which is reached only when no
								// header or caption row was written. Every written cell is linked
								// back to the formula cell as its driller.
								if (hrow + row != _cell.Row || col != 0)
								{
									_cell.Sheet.SetFormulaAt(row + hrow, col + hcol, rs.Item[row].Value[col].ToString(), rs.Item[row].Value[col]);
									_cell.Sheet.GetCellAt(row + hrow, col + hcol).SetDrillerCell(_cell);
								}
							}
						}

						if (_ouputLogToCell)
						{
							outputLog.AppendLine("Time to Set Formulas = " + ToTime(innerStartTime));
							innerStartTime = Stopwatch.GetTimestamp();
						}

						hrow = hrow + rs.Item.Length;

						if (rs.Page.LastPage)
							break;
						
						// PageGet is polled at most 101 times, with a 10 ms sleep after each miss,
						// roughly one second in all. tryCount passes 100 only when the page never
						// became ready.
						bool ready = false;
						string handle = rs.Page.Handle;
						int nextPage = rs.Page.No + 1;
						int tryCount = 0;

						do
						{
							qfl = connection.Engine.Fenteno.Query.PageGet(handle,nextPage,ref rs,ref ready);

							if (ready)
								break;

							System.Threading.Thread.Sleep(10);
							tryCount++;
						} while (tryCount <= 100);

						if (tryCount > 100)
							throw new Exception("Could Not Get Page " + nextPage + " Was Never Ready");

						if (_ouputLogToCell)
						{
							outputLog.AppendLine("Time to Get Next Page = " + ToTime(innerStartTime));
							innerStartTime = Stopwatch.GetTimestamp();
						}
					} // while(true)

					if (_ouputLogToCell)
					{
						outputLog.AppendLine("Time to Get And Set All Values = " + ToTime(startTime));
						startTime = Stopwatch.GetTimestamp();
					}

					// The totals row follows the last data row. Numeric columns get SubTotal
					// function 9 (a sum) over the data rows, and other columns are blank except
					// for "Totals" in column 0. For example, data in zero-based rows 6 to 9 of
					// column C gives orow 7 and hrow 10, so the formula is =SubTotal(9,C7:C10).
					if (outputTotals)
					{
						_cell.Sheet.EnsureSize(hrow + 1, hcol + rs.ColumnCount + 1);

						for (int col = 0; col < rs.ColumnCount; col++)
						{
							switch(rs.Columns.Item[col].DataType)
							{
								case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER:
								case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_LONG:
								case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE:
								case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE:
								case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY:

									string columnLetter = ExcelFunctions.ResolveColumnName(hcol + col + 1);

									_cell.Sheet.SetFormulaAt(hrow,hcol + col, "=SubTotal(9," + columnLetter + orow + ":" + columnLetter + hrow + ")");
									break;
								default:
									if (col == 0)
										_cell.Sheet.SetFormulaAt(hrow, hcol + col, "Totals", "Totals");
									else
										_cell.Sheet.SetFormulaAt(hrow, hcol + col, "", null);
									break;
							}
						}

						trow = hrow;
						hrow = hrow + 1;

						if (_ouputLogToCell)
						{
							outputLog.AppendLine("Time to Do Totals = " + ToTime(startTime));
							startTime = Stopwatch.GetTimestamp();
						}
					}
				} // if (rs.Item != null)

				// When the previous run covered more rows than this one, leftover rows of the old
				// block are cleared and their borders removed.
				if (settings.RowCount > (hrow - _cell.Row + 1))
				{
					for (int row = settings.RowCount - (settings.RowCount - hrow + _cell.Row); row < settings.RowCount - 1; row++)
					{
						for (int col = 0; col < settings.ColumnCount; col++)
							_cell.Sheet.ClearCell(row + _cell.Row,col + _cell.Column,AthenaClearOptions.All);
					}

					_cell.Sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(_cell.Sheet.SheetID,_cell.Row + settings.RowCount - (settings.RowCount - hrow + _cell.Row),_cell.Column,_cell.Row + settings.RowCount - 2,_cell.Column + settings.ColumnCount - 1), SelectBorderTypes.None);
				}

				// RowCount is stored one larger than the number of rows written. For example, a
				// header, a caption, 4 data rows and a totals row leave hrow at Row + 7, so
				// RowCount is 8. The formatting bounds below subtract 1 or 2 for this reason.
				settings.RowCount = hrow - _cell.Row + 1;
				settings.ColumnCount = rs.ColumnCount;
				// From here on hrow is an offset from the formula cell that counts the styled
				// header rows.
				hrow = 0;

				// "@" is kept as the format if no header styling step supplies one.
				string reportFormat = "@";

				if (outputHeaders)
				{
					AthenaStyle reportStyle;

					StyleFactory.ApplyHeaderFormatting(settings, _cell.Sheet.FormatManagerProvider.FormatManager, out reportStyle, out reportFormat);

					for (int col = 0; col < settings.ColumnCount; col++)
					{
						_cell.Sheet.SetStyleAt(hrow2,col + _cell.Column,_cell.Sheet.FormatManagerProvider.FormatManager.Styles.Find(reportStyle));
						_cell.Sheet.SetFormatAt(hrow2,col + _cell.Column,_cell.Sheet.FormatManagerProvider.FormatManager.Formats.Find(reportFormat));
					}

					hrow++;
				}

				if (outputCaptions)
				{
					AthenaStyle reportStyle;

					StyleFactory.ApplyCaptionsFormatting(settings,_cell.Sheet.FormatManagerProvider.FormatManager,out reportStyle,out reportFormat);
			
					for (int col = 0; col < settings.ColumnCount; col ++)
					{
						_cell.Sheet.SetStyleAt(hrow3, col + _cell.Column, _cell.Sheet.FormatManagerProvider.FormatManager.Styles.Find(reportStyle));
						_cell.Sheet.SetFormatAt(hrow3, col + _cell.Column, _cell.Sheet.FormatManagerProvider.FormatManager.Formats.Find(reportFormat));
					}

					hrow++;
				}

				// Detail rows are offsets from hrow up to RowCount minus 1, or minus 2 when totals
				// are on. With RowCount 8 and totals, offsets 2 to 5 are styled, which are the
				// four data rows.
				for (int row = hrow; row < settings.RowCount - (outputTotals == true ? 2 : 1); row++)
				{
					for (int col = 0; col < settings.ColumnCount; col++)
					{
						AthenaStyle reportStyle;

						StyleFactory.ApplyDetailFormatting(settings, _cell.Sheet.FormatManagerProvider.FormatManager, _cell.Sheet.OptionsProvider.AthenaOptions, rs.Columns.Item[col].DataType,out reportStyle, out reportFormat, row, hrow, settings.RowCount - (outputTotals == true ? 2 : 1));

						_cell.Sheet.SetStyleAt(row + _cell.Row,col + _cell.Column,_cell.Sheet.FormatManagerProvider.FormatManager.Styles.Find(reportStyle));
						_cell.Sheet.SetFormatAt(row + _cell.Row,col + _cell.Column,_cell.Sheet.FormatManagerProvider.FormatManager.Formats.Find(reportFormat));
					}
				}

				// trow is set only when a totals row was actually written. That never happens when
				// the result had no rows.
				if (outputTotals && trow >= 0)
				{
					for (int col = 0; col < settings.ColumnCount; col++)
					{
						AthenaStyle reportStyle;

						StyleFactory.ApplyTotalsFormatting(settings, _cell.Sheet.FormatManagerProvider.FormatManager, _cell.Sheet.OptionsProvider.AthenaOptions, rs.Columns.Item[col].DataType,out reportStyle, out reportFormat);

						_cell.Sheet.SetStyleAt(trow,col + _cell.Column,_cell.Sheet.FormatManagerProvider.FormatManager.Styles.Find(reportStyle));
						_cell.Sheet.SetFormatAt(trow,col + _cell.Column,_cell.Sheet.FormatManagerProvider.FormatManager.Formats.Find(reportFormat));
					}
				}

				// Borders run from the formula cell to the last written row and column, and only
				// when the stored options include ApplyBorderFormat.
				if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyBorderFormat))
					StyleFactory.ApplyFinalBorders(_cell.Sheet,settings.ReportStyle,_cell.Row,_cell.Column,_cell.Row + settings.RowCount - 2,_cell.Column + settings.ColumnCount - 1,outputHeaders,outputCaptions,outputTotals);

				// The stored settings are what let the next evaluation and _cell_AthenaCellCleanUp
				// find the extent of this block.
				_cell.Store(settings);
				_cell.RequiresCleanEvent = true;
				_cell.ContainsSQSQueries = true;
				_cell.SetDrillerCell(_cell);

				// If nothing claimed the formula cell's value, it shows an empty string.
				if (_rtnType == Identities.Number)
				{
					rtnValue = "";
					_rtnType = Identities.String;
				}

				if (_ouputLogToCell)
				{
					outputLog.AppendLine("Time to Finish = " + ToTime(startTime));
					startTime = Stopwatch.GetTimestamp();
				}
			}
			finally
			{
				// Runs on success and on exception alike. The log is written even when the query
				// failed, with line breaks turned into commas and the whole text wrapped in
				// quotes.
				AthenaConnectionManager.Instance.ReturnEngineConnection(connection);

				if (_ouputLogToCell)
				{
					outputLog.AppendLine("Time to Return Connection = " + ToTime(startTime));
					outputLog.AppendLine("Total Time In SQS Query In Cell " + _cell.ToString() + " = " + ToTime(totalStartTime));
					outputLog.AppendLine();

					_cell.Sheet.SetFormulaAt(_outputRow, _outputColumn, @"""" + outputLog.ToString().Replace("\r\n",",") + @"""");
				}
			}

			return rtnValue;
		}

		/// <summary>
		/// Formats the elapsed time since startTime to twelve decimal places for the timing log.
		/// </summary>
		private static string ToTime(long startTime)
		{
			long diff = Stopwatch.GetTimestamp() - startTime;

			TimeSpan time = new TimeSpan((long)((double)diff / Stopwatch.Frequency * 1e6));

			return time.TotalSeconds.ToString("#,##0.000000000000");
		}

		public override Identities ReturnType
		{
			get
			{
				return _rtnType;
			}
		}

		/// <summary>
		/// Every index returns the same signature text, matching the single entry reported by
		/// ParameterDescriptionCount.
		/// </summary>
		public override string GetParameterDescriptionAt(int index)
		{
			return "SQSREPORT(sqsQuery, outputHeaders, outputCaptions, outputTotals)";
		}

		public override int ParameterDescriptionCount
		{
			get
			{
				return 1;
			}
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Returns the result of an SQS Report query.";
		}
	}
}
