/*
 * Two NUnit checks. The first checks that a copy of a compressed blob gives back the bytes it was
 * made from. The second checks that a decimal attribute's MySQL update and insert SQL write 12.5
 * with a point while the thread culture uses a comma.
 */
using System.Globalization;
using System.Text;
using System.Threading;
using Agora.ReportDesk.Common;
using NUnit.Framework;

namespace Agora.ReportDesk.Common.Tests
{
	/// <summary>
	/// A copied compressed blob and a number attribute's SQL under a comma culture.
	/// </summary>
	[TestFixture]
	public class BlobCopyAndAttributeSqlTests
	{
		private const string BlobPassword = "BLOB_SECURITY_PASSWORD_PLACEHOLDER";

		[Test]
		public void CopyOfACompressedBlob_GivesTheSameData()
		{
			byte[] data = Encoding.UTF8.GetBytes(new string('y', 3000) + "end");
			ReportDeskBlob blob = new ReportDeskBlob(100001, ReportDeskBlob.MediaTypes.StreamingCompressedBuffer, data, 0);

			CollectionAssert.AreEqual(data, blob.CreateCopy().GetBinaryData(BlobPassword));
		}

		[Test]
		public void NumberAttributeSql_UsesAPointUnderACommaCulture()
		{
			CultureInfo saved = Thread.CurrentThread.CurrentCulture;
			// Under German formatting 12.5 prints as 12,5, and a comma there would split the value
			// inside the SQL lists.
			Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
			try
			{
				ReportDeskAttribute attribute = new ReportDeskAttribute(new ReportDeskNode(100001, 0, 1, 0), "Rate", "Rate", "", 12.5m);
				StringAssert.Contains(",NumberValue = 12.5", attribute.GenerateValueUpdateSQL(ReportDeskDBHints.MYSQL));
				StringAssert.Contains(",12.5,", attribute.GenerateValueInsertSQL(ReportDeskDBHints.MYSQL));
			}
			finally
			{
				// The culture is put back in finally, so a failed assertion does not leave later
				// tests on this thread under de-DE.
				Thread.CurrentThread.CurrentCulture = saved;
			}
		}
	}
}
