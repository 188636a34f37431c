/*
 * Pushes the formula engine through edge cases, using the Sheet and Cell hosts from CalculonTests
 * plus two more. Blank is an empty cell, and Grid is a rectangular range that is both a cell and
 * its own enumerator. Calculon walks a Grid with MoveNext, MoveDown and MoveAcross, and each of
 * these goes through Go to set the position and the current cell. SetUp rebuilds the sheet for
 * each test, and some tests add ranges to it before evaluating.
 */
using System;
using System.Collections;
using System.Globalization;
using System.Threading;
using NUnit.Framework;
using Agora.Common.Calculon;

namespace Agora.Common.Calculon.Tests
{
	/// <summary>An empty workbook cell.</summary>
	class Blank : Cell
	{
		public Blank() : base("", null) { }
		public override bool IsEmpty { get { return true; } }
	}

	/// <summary>A range of cells, given row by row, walked like a workbook range (null is an empty cell).</summary>
	class Grid : Cell, IEnumeratorCalculon<Calculatable>
	{
		readonly Cell[] _cells;
		readonly int _cols;
		int _row = -1, _col = -1;
		Cell _current;
		public Grid(string name, int cols, params object[] values) : base(name, null)
		{
			_cols = cols;
			// Values run row by row, and null becomes a Blank so a range can hold empty cells.
			// cols must be positive because positions are divided by it.
			_cells = Array.ConvertAll(values, v => v == null ? new Blank() : new Cell("", v));
		}
		public override bool IsCollection { get { return true; } }
		public override int GetEnumeratorSize { get { return _cells.Length; } }
		public override Identities ReturnType { get { return Identities.Unknown; } }
		/// <summary>
		/// Each call restarts the walk on this same object, so only one walk over a given Grid can
		/// run at a time.
		/// </summary>
		public override IEnumeratorCalculon<Calculatable> GetEnumerator() { Reset(); return this; }
		public Calculatable Current { get { return _current; } }
		object IEnumerator.Current { get { return _current; } }
		public void Dispose() { }
		public void Reset() { _row = -1; _col = -1; _current = null; }
		bool Go(int row, int col)
		{
			_row = row; _col = col;
			// The row count is the cell count divided by cols. Any position outside that leaves no
			// current cell and returns false, which ends a walk.
			bool ok = row >= 0 && row < _cells.Length / _cols && col >= 0 && col < _cols;
			_current = ok ? _cells[row * _cols + col] : null;
			return ok;
		}
		/// <summary>
		/// From the start position (-1, -1) the index is 0, so the walk begins at (0, 0). After the
		/// last column it wraps: with 2 columns, (0, 1) gives index 2, which is row 1, column 0.
		/// </summary>
		public bool MoveNext() { int i = Math.Max(_row, 0) * _cols + _col + 1; return Go(i / _cols, i % _cols); }
		public bool MoveDown(int count) { return Go(_row + count, 0); }
		/// <summary>
		/// Before the walk starts the row is taken as 0, so moving across from the start reaches
		/// column count - 1.
		/// </summary>
		public bool MoveAcross(int count) { return Go(Math.Max(_row, 0), _col + count); }
	}

	/// <summary>Edge cases of operators, names, large numbers, and date, lookup, statistical and text functions.</summary>
	[TestFixture]
	public class FormulaEdgeCaseTests
	{
		Sheet _sheet;
		ReferenceProviderList _providers;

		[SetUp]
		public void SetUp()
		{
			_sheet = new Sheet();
			_sheet.Cells["A1"] = new Cell("A1", 4m);
			_sheet.Cells["A2"] = new Cell("A2", 6m);
			_sheet.Cells["NOTE1"] = new Cell("NOTE1", 5m);
			_sheet.Cells["BLANKS"] = new Grid("BLANKS", 1);
			_providers = new ReferenceProviderList(_sheet);
		}

		object Eval(string formula)
		{
			return Factory.ResolveCalculation(formula, _providers).ToValue();
		}

		[Test]
		public void DoubleEqualsComparesValues()
		{
			Assert.Multiple(() =>
			{
				Assert.AreEqual(true, Eval("A1==4"));
				Assert.AreEqual(true, Eval("A2==A1+2"));
			});
		}

		[Test]
		public void NameStartingWithNotIsNotNegated()
		{
			// NOTE1 is a cell name, and its leading NOT must not be read as negation, so the
			// result is 5 + 1.
			Assert.AreEqual(6m, Convert.ToDecimal(Eval("NOTE1+1")));
		}

		[Test]
		public void DateFunctionsCountLikeExcel()
		{
			// 1 January 2022 is a Saturday.
			Assert.Multiple(() =>
			{
				Assert.AreEqual(0m, Convert.ToDecimal(Eval("NETWORKDAYS(DATE(2022,1,1),DATE(2022,1,1))")));
				Assert.AreEqual(1m, Convert.ToDecimal(Eval("WEEKNUM(DATE(2022,1,1))")));
			});
		}

		[Test]
		public void NumbersPastTheIntRangeAreHandled()
		{
			Assert.Multiple(() =>
			{
				// These values are past int.MaxValue, 2147483647, so parity and rounding must not
				// narrow them to int.
				Assert.AreEqual(true, Eval("ISEVEN(10000000000)"));
				Assert.AreEqual(true, Eval("ISODD(10000000001)"));
				Assert.AreEqual(3000000001m, Convert.ToDecimal(Eval("CEILING(3000000000.5,1)")));
			});
		}

		[Test]
		public void SubtotalGivesTheSameResultWhenEvaluatedAgain()
		{
			Calculatable calc = Factory.ResolveCalculation("SUBTOTAL(9,A1,A2)", _providers);
			Assert.AreEqual(10m, Convert.ToDecimal(calc.ToValue()));
			// A second evaluation of the same parsed calculation must give 4 + 6 again, with
			// nothing carried over from the first.
			Assert.AreEqual(10m, Convert.ToDecimal(calc.ToValue()));
		}

		[Test]
		public void EmptyRangeWithNumbersGivesTheirResult()
		{
			Assert.Multiple(() =>
			{
				Assert.AreEqual(5m, Eval("SUM(BLANKS,5)"));
				Assert.AreEqual(1m, Convert.ToDecimal(Eval("COUNT(BLANKS,5)")));
				Assert.AreEqual(5m, Eval("MAX(BLANKS,5)"));
				Assert.AreEqual(5m, Eval("MIN(BLANKS,5)"));
				// BLANKS has no cells, so only the literals count. 2 and 4 have mean 3 and squared
				// deviations 1 and 1, so the population variance is 2 / 2 = 1.
				Assert.AreEqual(1m, Eval("VARP(BLANKS,2,4)"));
			});
		}

		[Test]
		public void LookupsSkipEmptyCells()
		{
			_sheet.Cells["V1"] = new Grid("V1", 2, 10m, "a", null, null, 30m, "c");
			_sheet.Cells["V2"] = new Grid("V2", 2, 10m, "a", 20m, "b", null, null);
			_sheet.Cells["H1"] = new Grid("H1", 3, 10m, null, 30m, "a", null, "c");
			_sheet.Cells["H2"] = new Grid("H2", 3, 10m, 20m, null, "a", "b", null);
			Assert.Multiple(() =>
			{
				// The empty middle row is skipped rather than ending the search. So 25 matches the
				// largest key not above it, 10, and returns "a"; in V2, 40 matches 20 and returns
				// "b".
				Assert.AreEqual("a", Eval("VLOOKUP(25,V1,2)"));
				Assert.AreEqual("b", Eval("VLOOKUP(40,V2,2)"));
				Assert.AreEqual("a", Eval("HLOOKUP(25,H1,2)"));
				Assert.AreEqual("b", Eval("HLOOKUP(40,H2,2)"));
			});
		}

		[Test]
		public void CovarAndCorrelDropATextCellWithItsPair()
		{
			_sheet.Cells["X"] = new Grid("X", 1, 1m, 2m, 3m, 4m);
			_sheet.Cells["Y"] = new Grid("Y", 1, 2m, "x", 6m, 8m);
			Assert.Multiple(() =>
			{
				// The text in Y drops the pair (2, "x"), leaving (1,2), (3,6) and (4,8). Since y =
				// 2x, the covariance is twice the population variance of 1, 3 and 4 (14/9), which
				// gives 28/9, and the correlation is 1.
				Assert.AreEqual(28.0 / 9, Convert.ToDouble(Eval("COVAR(X,Y)")), 1e-9);
				Assert.AreEqual(1.0, Convert.ToDouble(Eval("CORREL(X,Y)")), 1e-9);
			});
		}

		[Test]
		public void NumbersAndTextInRangesAreMixed()
		{
			_sheet.Cells["N"] = new Grid("N", 1, 1m, 5m, 7m);
			_sheet.Cells["S"] = new Grid("S", 1, "a", "b");
			Assert.Multiple(() =>
			{
				Assert.AreEqual(7m, Eval("MAXA(N,S)"));
				Assert.AreEqual(1m, Eval("MINA(N,S)"));
				Assert.AreEqual(3m, Eval("COUNTA(N,S)"));
			});
		}

		[Test]
		public void FixedAndDollarUseTheCultureMarks()
		{
			_sheet.Cells["P"] = new Cell("P", 1234.5m);
			Calculatable fixedCalc = Factory.ResolveCalculation("FIXED(P,1,TRUE)", _providers);
			Calculatable dollarCalc = Factory.ResolveCalculation("DOLLAR(P,2)", _providers);
			// Both calculations are parsed before the culture changes, so the separators and the
			// currency symbol must be read at evaluation time. The finally block restores the
			// culture for later tests.
			CultureInfo culture = Thread.CurrentThread.CurrentCulture;
			Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
			try
			{
				Assert.Multiple(() =>
				{
					Assert.AreEqual("1.234,5", fixedCalc.ToValue());
					Assert.AreEqual("€1.234,50", dollarCalc.ToValue());
				});
			}
			finally
			{
				Thread.CurrentThread.CurrentCulture = culture;
			}
		}

		[Test]
		public void CleanDropsOnlyControlCharacters()
		{
			_sheet.Cells["T"] = new Cell("T", "\u0141\u00f3d\u017a\t\u041a\u043e\u0442");
			Assert.AreEqual("\u0141\u00f3d\u017a\u041a\u043e\u0442", Eval("CLEAN(T)"));
		}

		[Test]
		public void ByteFunctionsKeepWholeCharacters()
		{
			Assert.Multiple(() =>
			{
				Assert.AreEqual("", Eval("LEFTB(\"abc\")"));
				// A byte count that ends partway through a character leaves that character out, so
				// three bytes give one letter and the one-argument call gives none.
				Assert.AreEqual("a", Eval("LEFTB(\"abc\",3)"));
				Assert.AreEqual("c", Eval("RIGHTB(\"abc\",3)"));
				Assert.AreEqual("b", Eval("MIDB(\"abc\",2,3)"));
				Assert.AreEqual("xbc", Eval("REPLACEB(\"abc\",1,3,\"x\")"));
			});
		}

		[Test]
		public void SearchTakesPlainTextAndWildcards()
		{
			Assert.Multiple(() =>
			{
				// The search text is matched literally except for ?, * and ~, so . and [ are not
				// pattern characters, and case is ignored.
				Assert.AreEqual(3m, Convert.ToDecimal(Eval("SEARCH(\".\",\"ab.c\")")));
				Assert.AreEqual(2m, Convert.ToDecimal(Eval("SEARCH(\"[\",\"a[b\")")));
				Assert.AreEqual(2m, Convert.ToDecimal(Eval("SEARCH(\"B?D\",\"abcd\")")));
				Assert.AreEqual(3m, Convert.ToDecimal(Eval("SEARCH(\"c*f\",\"abcdef\")")));
				// ~ escapes the next character: ~? finds a real question mark at 4, and ~~* finds
				// a tilde followed by anything, at 2.
				Assert.AreEqual(4m, Convert.ToDecimal(Eval("SEARCH(\"~?\",\"why?\")")));
				Assert.AreEqual(2m, Convert.ToDecimal(Eval("SEARCH(\"~~*\",\"a~b\")")));
			});
		}
	}
}
