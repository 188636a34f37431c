using System;
using System.IO;
using NUnit.Framework;
using Torvodex.Common.Tools;

namespace AlnoLix.Tools.Tests
{
	/// <summary>
	/// Puts the machine data folder (and the user's configuration folder) into a fresh temporary
	/// folder before any configuration is read.
	/// </summary>
	[SetUpFixture]
	public class TestEnvironment
	{
		public static string MachineDataPath { get; private set; }

		[OneTimeSetUp]
		public void SetUp()
		{
			string root = Path.Combine(Path.GetTempPath(), "alnolix-tools-tests-" + Guid.NewGuid().ToString("N"));
			MachineDataPath = Path.Combine(root, "machine");
			Directory.CreateDirectory(MachineDataPath);
			Environment.SetEnvironmentVariable(ConfigFileManager.MachineDataPathVariable, MachineDataPath);
			Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(root, "user"));
		}

		[OneTimeTearDown]
		public void TearDown()
		{
			try { Directory.Delete(Path.GetDirectoryName(MachineDataPath), true); } catch (IOException) { }
		}
	}
}
