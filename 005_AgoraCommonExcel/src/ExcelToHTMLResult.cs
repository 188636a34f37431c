/*
 * Carries a conversion's outcome plus the images placed in it, kept in the order they were added.
 */
using System.Collections;
using Agora.Common.Base;

namespace Agora.Common.Excel
{
	public class ExcelToHTMLResult : AgoraResult 
	{
		ArrayList _images = new ArrayList();

		/// <summary>
		/// Constructors are private; Create and FromHTMLBuffer are the only way in, the latter
		/// handing the buffer to the base.
		/// </summary>
		private ExcelToHTMLResult(){}

		private ExcelToHTMLResult(string buffer) : base(buffer)
		{
		}

		public static ExcelToHTMLResult Create()
		{
			return new ExcelToHTMLResult();
		}

		public static ExcelToHTMLResult FromHTMLBuffer(string buffer)
		{
			return new ExcelToHTMLResult(buffer);
		}
		
		public void AddImage(ExcelToHTMLImage image)
		{
			_images.Add(image);
		}

		public int ImageCount
		{
			get { return _images.Count;}
		}

		public ExcelToHTMLImage GetImage(int index)
		{
			return (ExcelToHTMLImage)_images[index];
		}
	}
}
