// Torvodex.Common.Controls members that the list controls use (the common controls library is not in
// this tree): the image set, the XP style choice and the image manager.
using System.Collections.Generic;
using System.Drawing;

namespace Torvodex.Common.Controls
{
	/// <summary>Visual style of the common controls.</summary>
	public enum XPStyle { No, Standard, System, GradientGray }

	/// <summary>Images of the common image set.</summary>
	public enum CommonImages
	{
		/// <summary>
		/// COMM_DOT_INTERIOR has no case in Draw, so it comes back as a blank transparent 16×16
		/// bitmap.
		/// </summary>
		COMM_DOT_INTERIOR,
		ARROW_CARET_DOWN,
		ARROW_CARET_UP,
		CheckBoxChecked,
		CheckBoxSemiChecked,
		CheckBoxUnchecked,
		ExplorerMinus,
		ExplorerPlus,
		Minus,
		Plus
	}

	/// <summary>Draws and caches the common images.</summary>
	public sealed class CommonImageManager
	{
		/// <summary>
		/// Because there is one shared instance, every caller receives the same cached Image object
		/// for a given enum value.
		/// </summary>
		private static readonly CommonImageManager _singleton = new CommonImageManager();
		private readonly Dictionary<CommonImages, Image> _images = new Dictionary<CommonImages, Image>();

		public static CommonImageManager Singleton
		{
			get { return _singleton; }
		}

		public Image GetImage(CommonImages image)
		{
			Image result;
			// The first request for an image draws it and stores it; every later request returns
			// the stored bitmap.
			if (!_images.TryGetValue(image, out result))
			{
				result = Draw(image);
				_images[image] = result;
			}
			return result;
		}

		private static Image Draw(CommonImages image)
		{
			// Every image is 16×16 and starts fully transparent, so anything outside the drawn
			// shapes shows the background.
			Bitmap bmp = new Bitmap(16, 16);
			using (Graphics g = Graphics.FromImage(bmp))
			{
				g.Clear(Color.Transparent);
				switch (image)
				{
					case CommonImages.ARROW_CARET_DOWN:
						// This triangle has its base at y=6 from x=4 to x=12 and its tip at
						// (8,10); the up caret mirrors it.
						g.FillPolygon(Brushes.Black, new[] { new Point(4, 6), new Point(12, 6), new Point(8, 10) });
						break;
					case CommonImages.ARROW_CARET_UP:
						g.FillPolygon(Brushes.Black, new[] { new Point(4, 10), new Point(12, 10), new Point(8, 6) });
						break;
					case CommonImages.CheckBoxChecked:
					case CommonImages.CheckBoxSemiChecked:
					case CommonImages.CheckBoxUnchecked:
						// All three check box states share the white box outlined at (2,2) with
						// size 12. The checked state adds a tick, and the semi-checked state adds
						// a 7×7 gray square at (5,5).
						g.FillRectangle(Brushes.White, 2, 2, 12, 12);
						g.DrawRectangle(Pens.DimGray, 2, 2, 12, 12);
						if (image == CommonImages.CheckBoxChecked)
							g.DrawLines(Pens.Black, new[] { new Point(4, 8), new Point(7, 11), new Point(12, 4) });
						else if (image == CommonImages.CheckBoxSemiChecked)
							g.FillRectangle(Brushes.Gray, 5, 5, 7, 7);
						break;
					case CommonImages.ExplorerMinus:
					case CommonImages.ExplorerPlus:
					case CommonImages.Minus:
					case CommonImages.Plus:
						g.FillRectangle(Brushes.White, 4, 4, 8, 8);
						g.DrawRectangle(Pens.Gray, 4, 4, 8, 8);
						// All four glyphs share the bar at y=8 from x=6 to x=10, and the plus
						// forms add an upright bar at x=8. So the Explorer and plain variants look
						// the same.
						g.DrawLine(Pens.Black, 6, 8, 10, 8);
						if (image == CommonImages.ExplorerPlus || image == CommonImages.Plus)
							g.DrawLine(Pens.Black, 8, 6, 8, 10);
						break;
				}
			}
			// The Graphics object has already been disposed here, but the bitmap stays usable and
			// is owned by the cache.
			return bmp;
		}
	}
}
