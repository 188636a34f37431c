/*
 * Builds a document of two sections, each holding one paragraph with one text element, then gives
 * it a styled title and walks it with a handler whose callbacks do nothing. The test passes unless
 * one of these steps throws.
 */
using LansaRio.Common.Util;
using LansaRio.Common.Util.Error;
using NUnit.Framework;

namespace LansaRio.Common.Util.Document
{
	[TestFixture] 
	public class Document_Test
	{
		[Test] 
		public void testCreate()
		{
			Document doc = new Document();
			Section sec1 = doc.CreateNewSection();
			Paragraph p1a = sec1.CreateNewParagraph();
			TextElement te1a = p1a.CreateNewTextElement("Hello!");

			Section sec2 = doc.CreateNewSection();
			Paragraph p2a = sec2.CreateNewParagraph();
			TextElement te2a = p2a.CreateNewTextElement("Fish.");

			// Bold and Underline are joined with a bitwise OR, so TextFace values act as
			// combinable flags.
			doc.Title =new TextElement("Test Document",
				new TextStyle(TextSize.Large,TextFace.Bold|TextFace.Underline ));

			DocumentIterator it1 = new DocumentIterator();
			it1.WalkDocument(doc,new TestDocumentHandler());

		}

	}

	/// <summary>
	/// Each overridden start and end callback has an empty body, so visiting the document has no
	/// effect.
	/// </summary>
	public class TestDocumentHandler : DocumentContentHandlerAdapter
	{
		override public void OnDocumentStart( Document doc )
		{
		} 

		override public void OnDocumentEnd( Document doc )
		{
		} 

		override public void OnSectionStart( Section section ) 
		{
		} 

		override public void OnSectionEnd( Section section )
		{
		} 

		override public void OnParagraphStart( Paragraph paragraph )
		{
		} 

		override public void OnParagraphEnd( Paragraph paragraph )
		{
		} 

		override public void OnTableStart( Table table )
		{
		} 

		override public void OnTableEnd( Table table )
		{
		} 

		override public void OnTextElementStart( TextElement text )
		{
		} 

		override public void OnTextElementEnd( TextElement text )
		{
		} 
	}
}
