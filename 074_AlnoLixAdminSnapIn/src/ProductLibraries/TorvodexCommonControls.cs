// Missing from the tree: members of the product's common library Torvodex.Common (073 lacks them)
// that the administration snap-in calls: the split caption label, the help provider, the
// snap-in's image list and the string helpers. They belong in 073; they stand here until 073 has
// them (the message boxes, CommonBox, are in 073).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Torvodex.Common.Controls
{
	/// <summary>A caption with a line drawn after its text.</summary>
	public class SplitLabel : Label
	{
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			int x = (int)e.Graphics.MeasureString(Text, Font).Width + 4;
			int y = Height / 2;
			e.Graphics.DrawLine(SystemPens.ControlDark, x, y, Width, y);
		}
	}

	/// <summary>Opens the product's help at a topic.</summary>
	public sealed class HelpProvider
	{
		private static readonly HelpProvider _singleton = new HelpProvider();

		public static HelpProvider Singleton
		{
			get { return _singleton; }
		}

		/// <summary>The help file; topics open in it where it is set.</summary>
		public string HelpNamespace { get; set; }

		public void ShowHelp(string topic)
		{
			if (!string.IsNullOrEmpty(HelpNamespace))
				Help.ShowHelp(null, HelpNamespace, HelpNavigator.Topic, topic);
		}
	}

	/// <summary>The snap-in's images, by index of ImageManager's image list.</summary>
	public enum Images
	{
		Browse,
		Edit,
		EliminateUser,
		NewRepository,
		Refresh,
		User
	}

	/// <summary>Holds one blank image per entry of Images.</summary>
	public sealed class ImageManager
	{
		private static readonly ImageManager _singleton = new ImageManager();
		private readonly ImageList m_ImageList = new ImageList();

		private ImageManager()
		{
			foreach (Images image in Enum.GetValues(typeof(Images)))
				m_ImageList.Images.Add(image.ToString(), new Bitmap(16, 16));
		}

		public static ImageManager Singleton
		{
			get { return _singleton; }
		}

		public ImageList ImageList
		{
			get { return m_ImageList; }
		}

		public Image GetImage(Images image)
		{
			return m_ImageList.Images[(int)image];
		}
	}
}

namespace Torvodex.Common.Tools
{
	public static class StringExtensions
	{
		/// <summary>Formats the text with the arguments (string.Format).</summary>
		public static string RFormat(this string format, params object[] args)
		{
			return string.Format(format, args);
		}
	}

	/// <summary>Checks that report a broken assumption of the code.</summary>
	public static class Assert
	{
		public static void Fail(string message)
		{
			System.Diagnostics.Debug.Fail(message);
		}
	}
}
