using System;
using System.IO;
using System.Xml.Serialization;
using NUnit.Framework;
using LansaRio.Common.Util.Io;

namespace LansaRio.Common.Util.ExceptionInfo
{
	/// <summary>
	/// Test fixture for ExceptionInfoLookupFactory.
	/// </summary>
	[TestFixture]
	public class ExceptionInfoLookupFactory_Test
	{


		private IExceptionInfoLookup _lookup;
		private DirectoryInfo _testDir;

		/// <summary>
		/// Setup the look up with a serialisation of the classes.
		/// </summary>
		[SetUp] 
		public void Setup()
		{
			// Each test gets its own temp directory holding a freshly written lookup file, and
			// TearDown deletes it.
			_testDir = FileUtil.CreateTempDir("extinfo");
			string filePath = SaveTestLookUpFile(_testDir);

			_lookup = ExceptionInfoLookupFactory.Instance.GetExceptionInfoLookup( filePath );

			Assert.IsNotNull(_lookup,"Null IExceptionInfoLookup returned from ExceptionInfoLookupFactory");
		}

		/// <summary>
		/// Clear the factory and delete the test directory.
		/// </summary>
		[TearDown] 
		public void TearDown()
		{
			// The factory is a shared singleton, so it is cleared to stop a lookup made by one
			// test leaking into the next.
			ExceptionInfoLookupFactory.Instance.Clear();
			if ( _testDir != null && _testDir.Exists )
			{
				_testDir.Delete(true);
			}
			_lookup = null;
		}

		/// <summary>
		/// Test getting info by class name.
		/// </summary>
		[Test]
		public void GetByClassName() 
		{
			ExceptionInfo info = _lookup.GetByClassName("com.lansario.framework.common.errors.EmptyStringArgumentException");
			DoChecks(0, info);	
		}

		/// <summary>
		/// Test getting info by exception id.
		/// </summary>
		[Test]
		public void GetByExceptionId() 
		{
			ExceptionInfo info = _lookup.GetByExceptionId("1-7");
			DoChecks(1, info);	

			// An id with an extra third segment is expected to resolve to the same entry as its
			// first two segments.
			info = _lookup.GetByExceptionId("1-7-8002");
			DoChecks(1, info);	
		}

		/// <summary>
		/// Test decoding an error id ref.
		/// </summary>
		[Test]
		public void DecodeErrorIdRef() 
		{
			// The ref is split on colons and the expected results follow DoChecks codes 0 to 3 in
			// order; "99-99-6782" is not in the test data and is expected to give the "unknown"
			// entry.
			ExceptionInfo[] info = _lookup.DecodeErrorIdRef("1-1:1-7:99-99-6782:1-5");
            for (int i = 0; i < info.Length; i++)
			{
				this.DoChecks(i, info[i]);
			}
		}

		/// <summary>
		/// Test getting all the exceptions
		/// </summary>
		[Test]
		public void GetAll()
		{
			ExceptionInfo[] infos = _lookup.GetAll();
			// The test data holds three exceptions in one component; see GetTestComponents.
			Assert.AreEqual(3, infos.Length, "GetAll");
		}

		/// <summary>
		/// The code selects a fixed expectation set; any code not listed asserts nothing.
		/// </summary>
		private void DoChecks(int code, ExceptionInfo info)
		{
		
			switch (code)
			{
				case 0 :
				{
					Assert.AreEqual("com.lansario.framework.common.errors.EmptyStringArgumentException",info.ClassName, "Class name error");
					// The exception id is built as component id plus index, here "1" and "1".
					Assert.AreEqual("1-1", info.ExceptionId, "Exception id error");
					Assert.AreEqual("framework-errors", info.ComponentName, "Exception id error");
					break;
				}
				case 1 :
				{
					Assert.AreEqual("com.lansario.framework.common.errors.TestRuntimeException",info.ClassName, "Class name error");
					Assert.AreEqual("1-7", info.ExceptionId, "Exception id error");
					Assert.AreEqual("framework-errors", info.ComponentName, "Exception id error");
					break;
				}
				case 2 :
				{
					Assert.AreEqual("unknown",info.ClassName, "Class name error");
					Assert.AreEqual("unknown", info.ExceptionId, "Exception id error");
					Assert.AreEqual("unknown", info.ComponentName, "Exception id error");
					break;
				}
				case 3 :
				{
					Assert.AreEqual("com.lansario.framework.common.errors.SSException",info.ClassName, "Class name error");
					Assert.AreEqual("1-5", info.ExceptionId, "Exception id error");
					Assert.AreEqual("framework-errors", info.ComponentName, "Exception id error");
					break;
				}
			}
		}

		#region Support methods

		/// <summary>
		/// Create and serialise some components to a file in the given directory.
		/// </summary>
		/// <param name="dir">The directory in which to create the file.</param>
		/// <returns>The full path of the created file.</returns>
		private static string SaveTestLookUpFile(DirectoryInfo dir)
		{
			// Serialise the component list
			string filePath = Path.Combine(dir.FullName, "all-exception-ids.xml");
			TextWriter writer = null;
			try
			{
				writer = new StreamWriter(filePath);
				XmlSerializer serializer = new XmlSerializer(typeof(ApplicationExceptions));
				serializer.Serialize(writer, GetTestComponents());
			}
			finally
			{
				if (writer != null)
				{
					// Closed in finally so that the file is released even if serialisation throws,
					// letting TearDown delete the directory.
					writer.Close();
				}
			}
			return filePath;
		}

		/// <summary>
		/// Create a test ComponentList.
		/// </summary>
		/// <returns>The created list.</returns>
		/// <remarks>
		/// There is one component, with 3 exceptions, indexed:
		///	1 - EmptyStringArgumentException
		///	7 - TestRuntimeException
		///	5 - SSException
		/// </remarks>
		public static ApplicationExceptions GetTestComponents()
		{
			ApplicationExceptions list = new ApplicationExceptions();
			Component component;
			ExceptionInfo info;
					
			// Component id "1" is the first part of every expected exception id, for example
			// "1-7".
			component = list.CreateComponent("1", "framework-errors");
			info = new ExceptionInfo();
			info.Index = "1";
			info.ClassName = "com.lansario.framework.common.errors.EmptyStringArgumentException";
			component.AddException(info);
			info = new ExceptionInfo();
			info.Index = "7";
			info.ClassName = "com.lansario.framework.common.errors.TestRuntimeException";
			component.AddException(info);
			info = new ExceptionInfo();
			// Indexes are not added in numeric order, so no test may depend on ordering by index.
			info.Index = "5";
			info.ClassName = "com.lansario.framework.common.errors.SSException";
			component.AddException(info);

			return list;
		}
		#endregion
	}
}
