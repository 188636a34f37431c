/*
 * Describes one stop of a color gradient, a color index at a position, and orders stops by
 * position through CompareTo.
 */
using System;
using System.Runtime.Serialization;
namespace Torvodex.onVision.Forms.Colors
{
	[Serializable]
	[DataContract()]
	public class GradientColor : IComparable
	{
		[DataMember(Name = "ColorIndex")]
		private ColorIndex _colorIndex;

		[DataMember(Name = "Position")]
		private float _position;

		public GradientColor(ColorIndex colorIndex, float position)
		{
			_colorIndex = colorIndex;
			_position = position;
		}

		public ColorIndex ColorIndex
		{
			get { return _colorIndex; }
			set { _colorIndex = value; }
		}

		public float Position
		{
			get { return _position; }
			// The setter passes the value through EnsureBoundaries with limits 0 and 1, while the
			// constructor stores the position as given.
			set { _position = NumericHelpers.EnsureBoundaries(value, 0f, 1f); }
		}

		public int CompareTo(object obj)
		{
			GradientColor otherObj = obj as GradientColor;

			// Null or a non-GradientColor object returns -1, placing it after this stop.
			if (otherObj == null)
				return -1;

			if (_position < otherObj._position)
				return -1;

			if (_position == otherObj._position)
				return 0;

			return 1;
		}

		public GradientColor CLone()
		{
			// The color index is rebuilt with new ColorIndex, so the clone does not share it.
			return new GradientColor(new ColorIndex(_colorIndex), _position);
		}
	}
}
