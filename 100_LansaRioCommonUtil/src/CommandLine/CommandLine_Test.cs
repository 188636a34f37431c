/*
 * Drives the CommandLine parser through NUnit tests. Each test splits a string on single spaces
 * and registers the fixture's switches and positional arguments through SetupArguments. It then
 * calls Process and either checks IsPresent and Value on those objects or expects
 * InvalidCommandLineArgumentsException. Together the tests pin down prefix matching of switch
 * names, quote handling on values and the required count of positional arguments.
 */
using System;

using NUnit.Framework;

using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.CommandLine
{
	/// <summary>
	/// Summary description for CommandLineTest.
	/// </summary>
	[TestFixture]
	public class CommandLine_Test
	{
		private Switch _switch1;
		private ValueSwitch _vsu;
		private ValueSwitch _vsp;
		private PositionalArgument _p1;
		private PositionalArgument _p2;
		private Switch _partialSwitch;
		private ValueSwitch _partialVs;

		/// <summary>
		/// Builds fresh argument objects before every test, so presence flags and values set by one
		/// Process call cannot leak into the next test.
		/// </summary>
		[SetUp]
		public void SetUp()
		{
			_switch1 = new Switch("s");
			_vsu = new ValueSwitch("u");
			_vsp = new ValueSwitch("p");
			_p1 = new PositionalArgument();
			_p2 = new PositionalArgument();
			_partialSwitch = new Switch("ugm");
			_partialVs = new ValueSwitch("innocence");
		}

		[TearDown]
		public void TearDown()
		{
		}

		[Test]
		public void ProcessNormal()
		{
			// Abbreviated switches are expected to match by prefix: "-ug" sets the switch named
			// "ugm" and "-innoce" sets the value switch named "innocence", while p1 and p2 fill
			// the positionals in order between switches.
			string commandLine = "-u admin p1 -s -p password -ug p2 -innoce brilliant";
			var cmdLine = new CommandLine(commandLine.Split(' '));
			SetupArguments(cmdLine);
			Boolean ok = cmdLine.Process();
			Assert.AreEqual(_switch1.IsPresent, true);
			Assert.AreEqual(_vsu.IsPresent, true);
			Assert.AreEqual(_vsp.IsPresent, true);
			Assert.AreEqual(_p1.IsPresent, true);
			Assert.AreEqual(_p2.IsPresent, true);
			Assert.AreEqual(_vsu.Value, "admin");
			Assert.AreEqual(_vsp.Value, "password");
			Assert.AreEqual(_p1.Value, "p1");
			Assert.AreEqual(_p2.Value, "p2");
			Assert.AreEqual(_partialSwitch.IsPresent, true);
			Assert.AreEqual(_partialVs.IsPresent, true);
			Assert.AreEqual(_partialVs.Value, "brilliant");
			Assert.AreEqual(ok, true);
		}

		[Test]
		public void ProcessValueSwitchWithEmptyValue()
		{
			// Split keeps the quote characters, so -p receives a two-character token of quotes;
			// the test expects Process to strip them, giving an empty string, and to turn
			// "innocence" in quotes into innocence.
			string commandLine = "-u admin -p \"\" p1 p2 -innocence \"innocence\"";
			var cmdLine = new CommandLine(commandLine.Split(' '));
			SetupArguments(cmdLine);
			Boolean ok = cmdLine.Process();
			Assert.AreEqual(_vsu.IsPresent, true);
			Assert.AreEqual(_vsp.IsPresent, true);
			Assert.AreEqual(_vsu.Value, "admin");
			Assert.AreEqual(_vsp.Value, "");
			Assert.AreEqual(_p1.Value, "p1");
			Assert.AreEqual(_p2.Value, "p2");
			Assert.AreEqual(ok, true);
			Assert.AreEqual(_partialVs.Value, "innocence");
		}

		[Test]
		public void ProcessEmptySwitch()
		{
			Assert.Throws<InvalidCommandLineArgumentsException>(() =>
				{
					// A bare dash names no switch, so Process is expected to throw.
					string commandLine = "-u admin - -innoce brilliant";
					var cmdLine = new CommandLine(commandLine.Split(' '));
					SetupArguments(cmdLine);
					Boolean ok = cmdLine.Process();
				});
		}

		[Test]
		public void ProcessValueSwitchWithoutValue()
		{
			// A value switch takes the next token as its value even when that token looks like a
			// switch, so -u is expected to hold "-s".
			string commandLine = "-u -s p1 -p password -ug p2 -innoce brilliant";
			var cmdLine = new CommandLine(commandLine.Split(' '));
			SetupArguments(cmdLine);
			Boolean ok = cmdLine.Process();
			StringAssert.AreEqualIgnoringCase("-s", _vsu.Value);
			Assert.AreEqual(ok, true);
		}

		[Test]
		public void ProcessUnsupportedSwitch()
		{
			Assert.Throws<InvalidCommandLineArgumentsException>(() =>
				{
					string commandLine = "-unsupported";
					var cmdLine = new CommandLine(commandLine.Split(' '));
					SetupArguments(cmdLine);
					Boolean ok = cmdLine.Process();
				});
		}

		[Test]
		public void ProcessMorePositionalValues()
		{
			Assert.Throws<InvalidCommandLineArgumentsException>(() =>
				{
					// Three positional tokens against two registered positionals must throw.
					string commandLine = "-u admin p1 p2 p3";
					var cmdLine = new CommandLine(commandLine.Split(' '));
					SetupArguments(cmdLine);
					Boolean ok = cmdLine.Process();
				});
		}

		[Test]
		public void ProcessDefficientPositionalValues()
		{
			Assert.Throws<InvalidCommandLineArgumentsException>(() =>
				{
					// Here p2 is consumed as the value of -p, leaving only one positional token,
					// so the missing second positional must throw.
					string commandLine = "p1 -u admin -p p2";
					var cmdLine = new CommandLine(commandLine.Split(' '));
					SetupArguments(cmdLine);
					Boolean ok = cmdLine.Process();
				});
		}

		[Test]
		public void ProcessEmptySwitchAsLastParameter()
		{
			// An empty quoted value as the final token must still be read as a value, not treated
			// as a missing one.
			string commandLine = "p1 p2 -u admin -p \"\"";
			var cmdLine = new CommandLine(commandLine.Split(' '));
			SetupArguments(cmdLine);
			Boolean ok = cmdLine.Process();
			Assert.AreEqual(_vsu.IsPresent, true);
			Assert.AreEqual(_vsp.IsPresent, true);
			Assert.AreEqual(_p1.IsPresent, true);
			Assert.AreEqual(_p2.IsPresent, true);
			Assert.AreEqual(_vsu.Value, "admin");
			Assert.AreEqual(_vsp.Value, "");
			Assert.AreEqual(ok, true);
		}

		/// <summary>
		/// Registration order of the positionals, p1 then p2, decides which token fills which, as
		/// ProcessNormal shows with "p1" arriving before "p2".
		/// </summary>
		private void SetupArguments(CommandLine cmdLine)
		{
			_switch1.Description = "This is a switch.";
			_vsu.Description = "This is username value switch.";
			_vsp.Description = "This is password value switch.";
			_partialSwitch.Description = "This is a partial matched switch.";
			_partialVs.Description = "This is a partial mathced value switch.";

			_p1.LookupCode = "p1";
			_p1.Description = "This is positinal argument p1";
			_p2.LookupCode = "p2";
			_p2.Description = "This is positinal argument p2";

			cmdLine.AddSwitch(_switch1);
			cmdLine.AddSwitch(_vsu);
			cmdLine.AddSwitch(_vsp);

			cmdLine.AddPostionalArgument(_p1);
			cmdLine.AddPostionalArgument(_p2);

			cmdLine.AddSwitch(_partialSwitch);
			cmdLine.AddSwitch(_partialVs);
		}
	}
}
