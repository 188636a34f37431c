/*
 * Checks that HtmlConverter.ToHTML turns a Document into one fixed HTML string: a body, an outer
 * div padded by 8px, a div for each section and a div for each paragraph whose text ends in <br>.
 * Each test compares the whole string, so any change to that markup fails every test here.
 */
using NUnit.Framework;

namespace LansaRio.Common.Util.Document
{
	[TestFixture]
	public class HtmlConverter_Test
	{
		[Test]
		public void Test_SimpleDoc()
		{
			Document doc = new Document();
			doc.CreateNewSection().CreateNewParagraph("Test Text");
			string actual =  HtmlConverter.ToHTML(doc);
			Assert.AreEqual("<body scroll='auto'><div style='padding:8px'><div><div>Test Text<br></div></div></div></body>",actual);			
		}
		[Test]
		public void Test_NamedSectionStyle()
		{
			// A section style named after a document style takes that style's indent.
			Document doc = new Document();
			doc.DocumentStyles = new StylesCollection();
			SectionStyle indented = new SectionStyle("Indented");
			indented.Indent = 1;
			doc.DocumentStyles.SectionStyles["Indented"] = indented;
			doc.CreateNewSection(new SectionStyle("Indented")).CreateNewParagraph("Test Text");
			string actual =  HtmlConverter.ToHTML(doc);
			// An Indent of 1 comes out as padding-left:40px on the section div, while a section
			// with no style gets a bare div.
			Assert.AreEqual("<body scroll='auto'><div style='padding:8px'><div style='padding-left:40px'><div>Test Text<br></div></div></div></body>",actual);			
		}
		[Test]
		public void Test_SpecialChars()
		{
			Document doc = new Document();
			doc.CreateNewSection().CreateNewParagraph("Special Chars : <>&\"");
			string actual =  HtmlConverter.ToHTML(doc);
			// The characters <, >, & and " become entity references, so they print as text rather
			// than as markup.
			Assert.AreEqual("<body scroll='auto'><div style='padding:8px'><div><div>Special Chars : &lt;&gt;&amp;&quot;<br></div></div></div></body>",actual);			
		}
		
		[Test]
		public void Test_LessThanBetweenNumbers()
		{
			Document doc = new Document();
			// A < with spaces and digits around it is not a tag, yet it is still escaped.
			doc.CreateNewSection().CreateNewParagraph("Account Allocation-Filter:[81001 < LedgerLine.ledgerCode < 81005]");
			string actual =  HtmlConverter.ToHTML(doc);
			Assert.AreEqual("<body scroll='auto'><div style='padding:8px'><div><div>Account Allocation-Filter:[81001 &lt; LedgerLine.ledgerCode &lt; 81005]<br></div></div></div></body>",actual);			
		}
	}
}
