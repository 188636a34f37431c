/*
 * Tests the token generator's round trip and the cases it refuses. Both static passwords are set
 * before every test, because the refusal test overwrites them and static values persist between
 * tests. A token made by generateToken is read back with extractInfo, which fills its ref
 * arguments. Changing one character, removing one, or using a wrong extraction or generation
 * password each throws.
 */
using System;
using Agora.Portal.Tokenizer;
using NUnit.Framework;

namespace Agora.Portal.Tokenizer.Tests
{
	[TestFixture]
	public class TokenGeneratorTests
	{
		private const string GenerationPassword = "TOKEN_GENERATION_PASSWORD_PLACEHOLDER";
		private const string ExtractionPassword = "TOKEN_EXTRACTION_PASSWORD_PLACEHOLDER";

		[SetUp]
		public void SetPasswords()
		{
			// Restores both passwords before each test, undoing the "wrong" values set at the end
			// of the refusal test.
			TokenGenerator.TokenGenerationPassword = GenerationPassword;
			TokenGenerator.TokenExtractionPassword = ExtractionPassword;
		}

		[Test]
		public void GeneratedToken_ExtractsToTheSameSessionInfo()
		{
			// Taken before generation so the token's creation ticks can be checked to lie between
			// this value and the time after extraction.
			long before = DateTime.Now.Ticks;
			string token = TokenGenerator.generateToken("jsmith", "Editors", new int[] { 2, 0, 0, 0, 0, 0, 0, 0, 16 }, 20, "hash+/=");

			string user = null, profile = null, secMask = null, hash = null;
			int timeout = 0;
			long created = 0;
			TokenGenerator.extractInfo(token, ref user, ref profile, ref secMask, ref timeout, ref created, ref hash);

			Assert.AreEqual("jsmith", user);
			Assert.AreEqual("Editors", profile);
			// The integer mask comes back as its values joined by commas.
			Assert.AreEqual("2,0,0,0,0,0,0,0,16", secMask);
			Assert.AreEqual(20, timeout);
			// The hash contains '+', '/' and '=' and comes back unchanged.
			Assert.AreEqual("hash+/=", hash);
			Assert.That(created, Is.InRange(before, DateTime.Now.Ticks));
			StringAssert.DoesNotContain("jsmith", token);
		}

		[Test]
		public void WrongGateOrDamagedToken_IsRefused()
		{
			string token = TokenGenerator.generateToken("jsmith", "Editors", "1,0,0,0,0,0,0,0,0", 20, "h");
			string user = null, profile = null, secMask = null, hash = null;
			int timeout = 0;
			long created = 0;

			// Assert.Throws<Exception> requires exactly System.Exception, not a subclass. This
			// damages the token by replacing its last character.
			Assert.Throws<Exception>(() => TokenGenerator.extractInfo(token.Substring(0, token.Length - 1) + "z", ref user, ref profile, ref secMask, ref timeout, ref created, ref hash));
			// This removes the second-to-last character.
			Assert.Throws<Exception>(() => TokenGenerator.extractInfo(token.Substring(0, token.Length - 2) + token.Substring(token.Length - 1), ref user, ref profile, ref secMask, ref timeout, ref created, ref hash));

			TokenGenerator.TokenExtractionPassword = "wrong";
			Assert.Throws<Exception>(() => TokenGenerator.extractInfo(token, ref user, ref profile, ref secMask, ref timeout, ref created, ref hash));
			TokenGenerator.TokenGenerationPassword = "wrong";
			// Generation itself throws under a wrong generation password.
			Assert.Throws<Exception>(() => TokenGenerator.generateToken("jsmith", "Editors", "1", 20, "h"));
		}
	}
}
