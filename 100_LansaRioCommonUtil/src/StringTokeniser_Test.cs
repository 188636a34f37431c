/*
 * Checks StringTokeniser's splitting: default whitespace delimiters, custom delimiter sets,
 * optional return of delimiters as tokens, the Count of tokens, and failure when a caller reads
 * past the last token.
 */
using System;
using NUnit.Framework;

namespace LansaRio.Common.Util
{
	[TestFixture]
	public class StringTokeniser_Test
	{
		[Test]
		public void Tokeniser()
		{
			// With no delimiter argument, both the space and the tab split tokens.
			StringTokeniser tokeniser = new StringTokeniser("one two\tthree");

			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual("one", tokeniser.NextToken());
			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual("two", tokeniser.NextToken());
			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual("three", tokeniser.NextToken());
			Assert.IsFalse(tokeniser.HasMoreTokens());
		}

		[Test]
		public void TokeniserWithDelims()
		{
			StringTokeniser tokeniser = new StringTokeniser("one two three", " ");

			// Count gives the total number of tokens before any token is read.
			Assert.AreEqual(3, tokeniser.Count);
			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual("one", tokeniser.NextToken());
			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual("two", tokeniser.NextToken());
			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual("three", tokeniser.NextToken());
			Assert.IsFalse(tokeniser.HasMoreTokens());
		}

		[Test]
		public void TokeniserWithDelimsAndNotIncludingDelims()
		{
			// With false the delimiters are dropped, so "one,two.three" yields three tokens.
			StringTokeniser tokeniser = new StringTokeniser("one,two.three", ",.", false);

			Assert.AreEqual(3, tokeniser.Count);
			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual("one", tokeniser.NextToken());
			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual("two", tokeniser.NextToken());
			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual("three", tokeniser.NextToken());
			Assert.IsFalse(tokeniser.HasMoreTokens());
		}

		[Test]
		public void TokeniserWithDelimsAndIncludingDelims()
		{
			// With true each delimiter becomes its own token: three words plus "," and "." make
			// five.
			StringTokeniser tokeniser = new StringTokeniser("one,two.three", ",.", true);

			Assert.AreEqual(5, tokeniser.Count);
			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual("one", tokeniser.NextToken());
			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual(",", tokeniser.NextToken());
			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual("two", tokeniser.NextToken());
			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual(".", tokeniser.NextToken());
			Assert.IsTrue(tokeniser.HasMoreTokens());
			Assert.AreEqual("three", tokeniser.NextToken());
			Assert.IsFalse(tokeniser.HasMoreTokens());
		}

		[Test]
		[ExpectedException(typeof (ArgumentOutOfRangeException))]
		public void TokeniserError1()
		{
			StringTokeniser tokeniser = new StringTokeniser("one");

			// The second call reads past the only token and must throw
			// ArgumentOutOfRangeException.
			tokeniser.NextToken();
			tokeniser.NextToken();
		}

		[Test]
		[ExpectedException(typeof (ArgumentOutOfRangeException))]
		public void TokeniserError2()
		{
			StringTokeniser tokeniser = new StringTokeniser("one");

			// The test passes only if one of these calls throws ArgumentOutOfRangeException; a
			// failed assertion raises a different exception type and fails the test.
			Assert.IsTrue(tokeniser.MoveNext(), "Can't move next.");
			StringAssert.AreEqualIgnoringCase("one", tokeniser.NextToken());

			Assert.IsFalse(tokeniser.MoveNext(), "Can move next.");
			Assert.IsNull(tokeniser.Current);
		}
	}
}
