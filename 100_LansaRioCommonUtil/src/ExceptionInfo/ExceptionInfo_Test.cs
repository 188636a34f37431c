/*
 * Checks how ExceptionInfo splits hyphen-separated ids. The first part is the component id, the
 * second is the exception index, and the first two joined give the id without the auxiliary code.
 */
using NUnit.Framework;

using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.ExceptionInfo
{
	[TestFixture]
	public class ExceptionInfo_Test
	{

		public ExceptionInfo_Test()
		{
		}

		[Test]
		public void GetComponentId()
		{
			Assert.AreEqual(ExceptionInfo.GetComponentId("123-456"), "123", "getComponentId");
			// A third part is ignored, so "987-654-3210" still yields component "987".
			Assert.AreEqual(ExceptionInfo.GetComponentId("987-654-3210"), "987", "getComponentId");
		}

		[Test]
		public void GetExceptionIndex()
		{
			Assert.AreEqual(ExceptionInfo.GetExceptionIndex("123-456"), "456", "getExceptionIndex");
			Assert.AreEqual(ExceptionInfo.GetExceptionIndex("987-654-3210"), "654", "getExceptionIndex");
		}

		[Test]
		public void GetExceptionIdWithoutAuxiliaryCode()
		{
			Assert.AreEqual(ExceptionInfo.GetExceptionIdWithoutAuxiliaryCode("123-456-7890"), "123-456", "getExceptionIdWithoutAuxiliaryCode");
			Assert.AreEqual(ExceptionInfo.GetExceptionIdWithoutAuxiliaryCode("987-654-3210"), "987-654", "getExceptionIdWithoutAuxiliaryCode");

		}
	}
}
