/*
 * Checks that a Vision Executive workbook added from disk becomes a launchable primary node whose
 * stored bytes and recorded size match the file. The repository is built once per fixture. The
 * test then writes a made-up workbook, lets the registry pick a handler from the file, and adds it
 * under parent 0.
 */
using System;
using System.IO;
using System.Text;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Executive;
using Ionic.Zip;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	[TestFixture]
	public class ExecutiveDocumentHandlerTests
	{
		private ReportDeskUser _admin;

		[OneTimeSetUp]
		public void CreateRepository()
		{
			_admin = ReportDeskRepository.Create("agora_reportdesk_executive_test");
		}

		/// <summary>A Vision Executive workbook: a zip archive with its Atom database, stored with its first bytes swapped in pairs.</summary>
		private static byte[] Workbook()
		{
			using (ZipFile zip = new ZipFile())
			using (MemoryStream stream = new MemoryStream())
			{
				// With no compression the 2000-byte entry stays full size, so the archive is far
				// longer than the 1002 bytes that the swap loop touches.
				zip.CompressionLevel = Ionic.Zlib.CompressionLevel.None;
				zip.AddEntry("Current/Database/Atom.mdb", Encoding.ASCII.GetBytes(new string('a', 2000)));
				zip.Save(stream);
				byte[] data = stream.ToArray();
				// i runs 0, 2, …, 1000, so 501 pairs are swapped: bytes 0 to 1001.
				for (int i = 0; i <= 1000; i += 2)
				{
					byte b = data[i];
					data[i] = data[i + 1];
					data[i + 1] = b;
				}
				return data;
			}
		}

		[Test]
		public void AddedWorkbook_IsStoredForLaunching()
		{
			byte[] workbook = Workbook();
			string file = ReportDeskRepository.WriteFile("Board Pack.ice", workbook);
			ReportDeskBaseDocument handler = ReportDeskDocuments.getDocument(file);
			Assert.IsInstanceOf<ReportDeskExecutiveDocument>(handler);

			ReportDeskNode node = handler.AddFile(file, 0, _admin);

			Assert.AreEqual("Board Pack", node.Code);
			Assert.IsTrue(handler.GetIsPrimaryItem(node, _admin));
			Assert.IsTrue(handler.GetIsLaunchable(node, _admin));
			// The node is read back from the database before launching, so the bytes compared come
			// from storage and must equal the swapped input exactly.
			CollectionAssert.AreEqual(workbook, handler.GetLaunchableFile(ReportDeskData.GetNode(node.NodeID, ReportDeskExecutiveDocument.CATEGORY, _admin, ReportDeskSecurity.SecurityModes.Read), _admin));
			Assert.AreEqual((decimal) workbook.Length, ReportDeskData.GetAttribute(node, "Orginal File Size", _admin).Value);
		}
	}
}
