/*
 * Pairs a display string with an optional color.
 */
using System.Drawing;

namespace Agora.Common.ExcelNumberFormat
{
	public class ExcelValue
	{
		private bool _overriddenColor = false;
		private string _value = "" ;
		private Color _color = Color.Empty;
		

		public ExcelValue(string value)
		{
			_value = value;
		}

		/// <summary>
		/// OverriddenColor turns true here even when the color passed is Color.Empty; the
		/// one-argument constructor leaves it false and the color Empty.
		/// </summary>
		public ExcelValue(string value, Color color)
		{
			_overriddenColor = true;
			_color = color;
			_value = value;
		}

		public string Value
		{
			get { return _value;}
		}

		public bool OverriddenColor
		{
			get {return _overriddenColor;}
		}

		public Color Color
		{
			get {return _color;}
		}


	}
}
