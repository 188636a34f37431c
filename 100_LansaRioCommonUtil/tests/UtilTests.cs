// Tests for the parts of LansaRio.Common.Util that the tests beside the code (*_Test.cs) leave
// uncovered: logging, SOAP faults, the error display form, preferences, performance timing, the
// per-namespace message resources, the XML element helpers and the XML-serialisable list.
using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Xml;
using System.Xml.Serialization;
using System.Web.Services.Protocols;
using System.Windows.Forms;
using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.I18N;
using LansaRio.Common.Util.Io;
using LansaRio.Common.Util.Logging;
using LansaRio.Common.Util.Performance;
using LansaRio.Common.Util.Preferences;
using LansaRio.Common.Util.Threads;
using LansaRio.Common.Util.Types;
using NUnit.Framework;

namespace LansaRio.Common.Util.Tests
{
	/// <summary>
	/// Each test writes its configuration into a fresh temporary folder. The logs go below
	/// SSLog.DefaultLogPath in a folder named by the package attribute and a file named by the name
	/// attribute, and TearDown deletes both folders.
	/// </summary>
	[TestFixture]
	public class SSLog_Test
	{
		private const string APP = "LansaRioUtilLogTest";
		private string _dir;

		[SetUp]
		public void SetUp()
		{
			// The "N" format gives 32 hex digits with no hyphens, so each run gets its own folder.
			_dir = Path.Combine(Path.GetTempPath(), "sslog-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(_dir);
		}

		[TearDown]
		public void TearDown()
		{
			Directory.Delete(_dir, true);
			string logDir = Path.Combine(SSLog.DefaultLogPath, APP);
			if (Directory.Exists(logDir)) Directory.Delete(logDir, true);
		}

		[Test]
		public void WritesEnabledLevelsToTheApplicationLogFile()
		{
			string config = Path.Combine(_dir, APP + ".SU.Config");
			File.WriteAllText(config, "<configuration><application name=\"" + APP + "\" package=\"" + APP + "\" level=\"DEBUG\" /></configuration>");

			SSLog log = new SSLog(typeof(SSLog_Test));
			try
			{
				log.InitialiseLogger(config);
				// Level DEBUG enables Debug but not Verbose.
				Assert.IsTrue(log.IsDebugEnabled);
				Assert.IsFalse(log.IsVerboseEnabled);

				log.Debug("written {0}", 42);
				log.Verbose("below the level");
				log.Error("unbalanced { brace {0}", "kept");

				string logFile = Path.Combine(Path.Combine(SSLog.DefaultLogPath, APP), APP + ".log");
				string text;
				// Opened with FileShare.ReadWrite because the logger may still hold the file open
				// for writing.
				using (var reader = new StreamReader(new FileStream(logFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
				{
					text = reader.ReadToEnd();
				}
				StringAssert.Contains("written 42", text);
				StringAssert.Contains("unbalanced { brace kept", text);
				StringAssert.DoesNotContain("below the level", text);
			}
			finally
			{
				// Runs in finally so the log files are released before TearDown deletes their
				// folder.
				log.DisableLogging();
			}
		}

		[Test]
		public void ReloadReplacesTheAppenders()
		{
			string first = Path.Combine(_dir, "first.SU.Config");
			string second = Path.Combine(_dir, "second.SU.Config");
			File.WriteAllText(first, "<configuration><application name=\"first\" package=\"" + APP + "\" level=\"INFO\" /></configuration>");
			File.WriteAllText(second, "<configuration><application name=\"second\" package=\"" + APP + "\" level=\"INFO\" /></configuration>");

			SSLog log = new SSLog(typeof(SSLog_Test));
			try
			{
				log.InitialiseLogger(first);
				log.Info("before the reload");
				// Initialising again with a second configuration must replace the first appenders
				// rather than add to them. The asserts below check that the second message is
				// found only in second.log.
				log.InitialiseLogger(second);
				log.Info("after the reload");
			}
			finally
			{
				log.DisableLogging();
			}
			string logDir = Path.Combine(SSLog.DefaultLogPath, APP);
			StringAssert.DoesNotContain("after the reload", File.ReadAllText(Path.Combine(logDir, "first.log")));
			StringAssert.Contains("after the reload", File.ReadAllText(Path.Combine(logDir, "second.log")));
		}
	}

	[TestFixture]
	public class SoapFault_Test
	{
		[Test]
		public void FaultWithoutStackTraceOrDetailMessageIsRead()
		{
			XmlDocument doc = new XmlDocument();
			// A detail that holds only a UserMessage; the test expects the missing parts to read
			// back as null rather than as empty strings.
			doc.LoadXml("<detail><e:Evolution xmlns:e='" + SOAPAdapter.NAMESPACE_EVOLUTION_FAULT_DETAILS + "'><e:Exception><e:UserMessage>Disk full</e:UserMessage></e:Exception></e:Evolution></detail>");

			EvolutionSOAPDetail[] details = SoapExceptionAdapter.AdaptSoapException(new SoapException("fault", SoapException.ServerFaultCode, "", doc.DocumentElement));

			Assert.AreEqual("Disk full", details[0].UserMessage);
			Assert.IsNull(details[0].DetailMessage);
			Assert.IsNull(details[0].StackTrace);
		}

		[Test]
		public void ExceptionChainTravelsAsFaultDetail()
		{
			// A two-level chain: a BackgroundException wrapping an
			// EmptyCollectionArgumentException.
			Exception chain = new BackgroundException(new EmptyCollectionArgumentException("orders"));

			SoapException fault = SOAPAdapter.CreateSoapException(chain, null);
			EvolutionSOAPDetail[] details = SoapExceptionAdapter.AdaptSoapException(fault);

			// One detail per exception, outermost first. The inner one carries its id "1-3", its
			// detail message with the argument filled in, and a stack text that starts with the
			// type's full name.
			Assert.AreEqual(2, details.Length);
			Assert.AreEqual("The background activity failed.", details[0].UserMessage);
			Assert.AreEqual("1-3", details[1].ErrorId);
			Assert.AreEqual("The collection argument 'orders' was empty.", details[1].DetailMessage);
			StringAssert.StartsWith(typeof(EmptyCollectionArgumentException).FullName, details[1].StackTrace);
		}

		[Test]
		public void FaultDetailConvertsBackToTheExceptionChain()
		{
			SoapException fault = SOAPAdapter.CreateSoapException(new BackgroundException(new EmptyCollectionArgumentException("orders")), null);

			// Converting back keeps the chain, and the inner user message is the general text
			// without the argument.
			SSException converted = SOAPAdapter.ConvertEvolutionSOAPException(fault) as SSException;

			Assert.IsNotNull(converted, "the fault detail is converted");
			Assert.AreEqual("The background activity failed.", converted.UserMessage);
			Assert.AreEqual("The collection argument is empty.", ((SSException)converted.InnerException).UserMessage);
		}
	}

	/// <summary>
	/// Windows Forms controls need a single-threaded apartment.
	/// </summary>
	[TestFixture, Apartment(ApartmentState.STA)]
	public class InternalUtilErrorDisplayForm_Test
	{
		[Test]
		public void ListsTheChainAndTogglesTheDetails()
		{
			Exception chain;
			// Thrown and caught so that chain.StackTrace is filled; an exception that is never
			// thrown has no stack trace.
			try { throw new BackgroundException(new EmptyCollectionArgumentException("orders")); }
			catch (BackgroundException e) { chain = e; }
			using (InternalUtilErrorDisplayForm form = new InternalUtilErrorDisplayForm(chain))
			{
				// Single() also checks that the form holds exactly one ListView and one TextBox.
				ListView list = form.Controls.OfType<ListView>().Single();
				TextBox details = form.Controls.OfType<TextBox>().Single();
				Button detailsButton = form.Controls.OfType<Button>().Single(b => b.Text == "&Details");

				Assert.AreEqual(2, list.Items.Count);
				Assert.AreEqual("1-3", list.Items[1].Text);
				Assert.AreEqual("The collection argument is empty.", list.Items[1].SubItems[1].Text);

				// Shown first because a control reports Visible as false while its form is not
				// shown.
				form.Show();
				Assert.IsFalse(details.Visible, "details start hidden");
				detailsButton.PerformClick();
				Assert.IsTrue(details.Visible, "the details button shows them");
				Assert.IsNotEmpty(chain.StackTrace);
				Assert.AreEqual(chain.StackTrace, details.Text, "the first row's stack is shown");
				form.Close();
			}
		}

		[Test]
		public void ListsAFaultWithoutDetail()
		{
			// A SoapException with no detail gives a single row holding its message.
			using (InternalUtilErrorDisplayForm form = new InternalUtilErrorDisplayForm(new SoapException("Server unavailable", SoapException.ClientFaultCode)))
			{
				ListView list = form.Controls.OfType<ListView>().Single();
				Assert.AreEqual(1, list.Items.Count);
				Assert.AreEqual("Server unavailable", list.Items[0].SubItems[1].Text);
			}
		}
	}

	[TestFixture]
	public class Preferences_Test
	{
		/// <summary>
		/// Runs the same checks on any store. The unique node name keeps runs apart, and the
		/// finally block removes the top node so that a failed assert leaves nothing behind.
		/// </summary>
		private static void StoreReadAndRemove(IPreferencesNode root)
		{
			string name = "UtilTest" + Guid.NewGuid().ToString("N");
			IPreferencesNode node = root.GetNodeForPath(name + "/child");
			try
			{
				string changedKey = null;
				node.PreferenceChanged += delegate(object sender, Preferences.Event.PreferenceChangeEventArgs e) { changedKey = e.Key; };

				// The indexer setter stores the value and raises PreferenceChanged with its key.
				node["count"] = 12;
				Assert.AreEqual("count", changedKey);
				node["data"] = new byte[] { 1, 2, 3 };

				Assert.AreEqual(12, node.GetInt32("count", -1));
				Assert.AreEqual(-1, node.GetInt32("missing", -1));
				CollectionAssert.AreEqual(new byte[] { 1, 2, 3 }, node.GetByteArray("data", null));
				// The tests expect the keys in the order they were stored.
				CollectionAssert.AreEqual(new[] { "count", "data" }, node.Keys);
				Assert.AreEqual("/" + name + "/child", node.AbsolutePath);
				Assert.IsTrue(root.NodeExists("/" + name + "/child"));

				Assert.IsTrue(node.RemovePreference("count"));
				Assert.AreEqual(-1, node.GetInt32("count", -1));
				Assert.Throws<PreferencesStorageException>(delegate { node["table"] = new System.Collections.Hashtable(); }, "a value the store cannot take is reported");
			}
			finally
			{
				root.GetNodeForPath(name).RemoveNode();
			}
			// Removing the parent node also removed its child.
			Assert.IsFalse(root.NodeExists("/" + name));
		}

		[Test]
		public void FileStoreKeepsTypedValues()
		{
			// Uses the user root, so the registry variant below writes under HKEY_CURRENT_USER.
			StoreReadAndRemove(WindowsFileSystemStore.Instance.GetUserRootNodeFromStorage());
		}

		[Test]
		public void RegistryStoreKeepsTypedValues()
		{
			StoreReadAndRemove(RegistryStore.Instance.GetUserRootNodeFromStorage());
		}
	}

	[TestFixture]
	public class Performance_Test
	{
		/// <summary>
		/// Records the last timing it is given instead of writing a Windows counter.
		/// </summary>
		private class RecordingCounter : IAverageTimingPerformanceCounter
		{
			public long Ticks = -1;
			public void AddTiming(long ticks) { Ticks = ticks; }
		}

		[Test]
		public void MissingCounterIsANoOpAndTimingsReachTheCounter()
		{
			// A category named with a fresh Guid cannot exist, yet the factory still returns a
			// counter and Increment does not throw.
			IIncrementingPerformanceCounter missing = PerformanceCounterFactory.CreateIncrementalCounter("LansaRio Util Tests " + Guid.NewGuid(), "none");
			Assert.IsNotNull(missing);
			missing.Increment();

			RecordingCounter counter = new RecordingCounter();
			// The test expects a positive tick count to have reached the counter once the using
			// block ends.
			using (new AverageTimingPerformanceCounterHelper(counter))
			{
				// Sleeping 20 ms makes the elapsed time clearly above zero ticks.
				Thread.Sleep(20);
			}
			Assert.Greater(counter.Ticks, 0L);
		}
	}

	[TestFixture]
	public class NamespaceResources_Test
	{
		[Test]
		public void MessagesComeFromTheNamespaceResources()
		{
			// Text comes from the resources of the type's namespace, and a missing key gives the
			// fallback.
			Assert.AreEqual("unassigned", NamespaceResources.GetText(typeof(SSException), "UnassignedText", "fallback"));
			Assert.AreEqual("fallback", NamespaceResources.GetText(typeof(SSException), "NoSuchKey", "fallback"));

			EmptyCollectionArgumentException e = new EmptyCollectionArgumentException("orders");
			Assert.AreEqual("The collection argument is empty.", e.UserMessage);
			Assert.AreEqual("1-3", e.ExceptionId);
			// BackgroundException has no assigned id, and ErrorIdRef joins the outer and inner ids
			// with a colon.
			Assert.AreEqual("<unassigned>", new BackgroundException(e).ExceptionId);
			Assert.AreEqual("<unassigned>:1-3", new BackgroundException(e).ErrorIdRef);
		}
	}

	[TestFixture]
	public class XmlUtil_Test
	{
		[Test]
		public void SubElementsAreFoundPastTextAndComments()
		{
			XmlDocument doc = new XmlDocument();
			// A comment and a text node come before the id element, so a lookup that took the
			// first child would fail.
			doc.LoadXml("<order><!-- placed online -->urgent<id>7</id></order>");

			Assert.AreEqual("7", XmlUtil.GetSubElementValue(doc.DocumentElement, "id"));
			XmlUtil.SetSubElementValue(doc.DocumentElement, "id", "8");
			// Setting the value replaces the text of the existing id element rather than adding a
			// new one.
			Assert.AreEqual("<id>8</id>", doc.DocumentElement.LastChild.OuterXml);
		}
	}

	[TestFixture]
	public class SerializableArrayList_Test
	{
		/// <summary>
		/// Goes through XmlSerializer so that WriteXml and ReadXml both run.
		/// </summary>
		private static SerializableArrayList RoundTrip(params object[] items)
		{
			SerializableArrayList list = new SerializableArrayList();
			list.AddRange(items);
			XmlSerializer serializer = new XmlSerializer(typeof(SerializableArrayList));
			StringWriter text = new StringWriter();
			serializer.Serialize(text, list);
			return (SerializableArrayList)serializer.Deserialize(new StringReader(text.ToString()));
		}

		[Test]
		public void AtomicItemsAreReadBackAndOtherTypesRefused()
		{
			// Order and types survive the round trip: 44.552M comes back as a decimal and true as
			// a bool.
			CollectionAssert.AreEqual(new object[] { "str", 44.552M, true }, RoundTrip("str", 44.552M, true));

			// Version is not atomic, so reading it back fails, and the UnsuitableTypeException
			// arrives wrapped in XmlSerializer's InvalidOperationException.
			Exception e = Assert.Throws<InvalidOperationException>(() => RoundTrip("str", new Version(1, 2)));
			Assert.IsInstanceOf<UnsuitableTypeException>(e.InnerException);
		}
	}
}
