/*
 * Groups the section, paragraph, text and table style collections for a document. Each is created
 * once per instance and exposed through a get-only property, so callers can't replace a
 * collection.
 */
namespace LansaRio.Common.Util.Document
{
	/// <summary>
	/// Contains all information regarding the styles of all objects within a document
	/// </summary>
	public class StylesCollection
	{
		public StylesCollection()
		{
		}

		public SectionStyleCollection SectionStyles
		{
			get {return _sectionStyles;}
		}

		private SectionStyleCollection _sectionStyles = new SectionStyleCollection();

		public ParagraphStyleCollection ParagraphStyles
		{
			get {return _paragraphStyles;}
		}

		private ParagraphStyleCollection _paragraphStyles = new ParagraphStyleCollection();

		public TextStyleCollection TextStyles
		{
			get {return _textStyles;}
		}

		private TextStyleCollection _textStyles = new TextStyleCollection();

		public TableStyleCollection TableStyles
		{
			get {return _tableStyles;}
		}

		private TableStyleCollection _tableStyles = new TableStyleCollection();
	}
}
