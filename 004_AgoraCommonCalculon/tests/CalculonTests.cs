/*
 * Evaluates formulas end to end against a small in-memory host. Sheet resolves cell names from a
 * case-insensitive dictionary of Cell values and declines every function, which leaves functions
 * and operators to Calculon. Eval parses each formula with Factory.ResolveCalculation and
 * evaluates it at once. SetUp rebuilds A1 = 4, A2 = 6 and B1 = "north" before every test.
 */
using System;
using System.Collections.Generic;
using NUnit.Framework;
using Agora.Common.Calculon;

namespace Agora.Common.Calculon.Tests
{
	/// <summary>A host cell holding a number or a string, resolved by name like a workbook cell.</summary>
	class Cell : CalculationReference
	{
		readonly string _name;
		readonly object _value;
		bool _ignoreHidden;
		public Cell(string name, object value) { _name = name; _value = value; }
		public override string Display() { return _name; }
		public override object ToValue() { return _value; }
		public override decimal ToNumberValue() { return Convert.ToDecimal(_value); }
		public override string ToStringValue() { return Convert.ToString(_value); }
		/// <summary>
		/// Anything but a string counts as a number, including a null value, which ToNumberValue
		/// then turns into 0 through Convert.ToDecimal.
		/// </summary>
		public override bool IsNumberValue { get { return !(_value is string); } }
		public override Identities ReturnType { get { return _value is string ? Identities.String : Identities.Number; } }
		public override bool IgnoreHiddenValues { get { return _ignoreHidden; } set { _ignoreHidden = value; } }
	}

	/// <summary>A host that resolves cell names from a dictionary and leaves everything else to Calculon.</summary>
	class Sheet : ReferenceProvider
	{
		public readonly Dictionary<string, Cell> Cells = new Dictionary<string, Cell>(StringComparer.OrdinalIgnoreCase);
		public CalculationReference ResolveReference(string code, ref bool wasResolved, ReferenceProviderList providers, Calculatable sender)
		{
			Cell c;
			// The name is trimmed before the lookup, so " A1 " still resolves. An unknown name
			// sets wasResolved to false and returns null.
			wasResolved = Cells.TryGetValue(code.Trim(), out c);
			return c;
		}
		/// <summary>
		/// This returns null without touching wasResolved, so every function name falls through to
		/// Calculon's own library.
		/// </summary>
		public Calculatable ResolveFunction(string functionName, string parameters, ref bool wasResolved, ReferenceProviderList providers, Calculatable sender) { return null; }
		public object ResolveDate(DateTime value, ref Identities returnType, ref bool wasHandled) { return value; }
		public object ResolveBool(bool value, ref Identities returnType, ref bool wasHandled) { return value; }
		public object ResolveString(string value, ref Identities returnType, ref bool wasHandled) { return value; }
	}

	[TestFixture]
	public class CalculonTests
	{
		ReferenceProviderList _providers;

		[SetUp]
		public void SetUp()
		{
			Sheet sheet = new Sheet();
			sheet.Cells["A1"] = new Cell("A1", 4m);
			sheet.Cells["A2"] = new Cell("A2", 6m);
			sheet.Cells["B1"] = new Cell("B1", "north");
			_providers = new ReferenceProviderList(sheet);
		}

		object Eval(string formula)
		{
			return Factory.ResolveCalculation(formula, _providers).ToValue();
		}

		[Test]
		public void EvaluatesFunctionsOperatorsAndReferences()
		{
			// SUM(4,6)*2 + LEN("north") - 2 = 20 + 5 - 2 = 23.
			Assert.AreEqual(23m, Convert.ToDecimal(Eval("SUM(A1,A2)*2+LEN(B1)-2")));
			Assert.AreEqual("NORTH-6", Convert.ToString(Eval("UPPER(B1)&\"-\"&MAX(A1,A2)")));
			Assert.AreEqual("big", Convert.ToString(Eval("IF(A2>A1,\"big\",\"small\")")));
		}

		[Test]
		public void OperatorPrecedenceAndBrackets()
		{
			// A leading = is accepted as it would be in a cell, and * binds before +.
			Assert.AreEqual(14m, Convert.ToDecimal(Eval("=2+3*4")));
			Assert.AreEqual(20m, Convert.ToDecimal(Eval("(2+3)*4")));
			Assert.AreEqual(-4m, Convert.ToDecimal(Eval("-A1")));
		}

		[Test]
		public void NestedFunctionsAreResolved()
		{
			Assert.AreEqual(10m, Convert.ToDecimal(Eval("SUM(A1,MAX(A2,3))")));
		}

		[Test]
		public void UnclosedBracketIsClosed()
		{
			// The missing closing bracket is supplied, so the formula still sums 4 and 6.
			Assert.AreEqual(10m, Convert.ToDecimal(Eval("SUM(A1,A2")));
		}
	}
}
