/*
 * Holds an image's file name and its placement as x, y, width and height, set once by either
 * constructor and then only read.
 */
using System.Drawing;

namespace Agora.Common.Excel
{
	public class ExcelToHTMLImage
	{
		private string _filename = ""; 
		private int _x;
		private int _y;
		private int _width;
		private int _height;

		
		public ExcelToHTMLImage(string filename, int x, int y, int width, int height)
		{
			_x = x;
			_y = y;
			_width = width;
			_height = height;
			_filename = filename;
		}

		/// <summary>
		/// Copies the four values out of the rectangle, so later changes to that rectangle don't
		/// reach this object.
		/// </summary>
		public ExcelToHTMLImage(string filename, Rectangle bounds)
		{
			_x = bounds.X;
			_y = bounds.Y;
			_width = bounds.Width;
			_height = bounds.Height;
			_filename = filename;
		}

		public string Filename
		{
			get { return _filename;}
		}

		public int X
		{
			get { return _x;}
		}

		public int Y
		{
			get { return _y;}
		}

		public int Width
		{
			get { return _width;}
		}

		public int Height
		{
			get { return _height;}
		}
	}
}
