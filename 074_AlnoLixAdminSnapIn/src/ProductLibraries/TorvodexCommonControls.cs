// Missing from the tree: members of the product's common library Torvodex.Common (073 lacks them)
// that the administration snap-in calls: message boxes, the split caption label, the help
// provider, the snap-in's image list and the string helpers. They belong in 073; they stand here
// until 073 has them.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Torvodex.Common.Controls
{
	public enum CommonBoxButtons { OK, OKCancel, YesNo, YesNoCancel }
	public enum CommonBoxDefaultButton { Button1, Button2, Button3 }
	public enum CommonBoxResult { None, OK, Cancel, Yes, No }

	/// <summary>The product's message boxes.</summary>
	public static class CommonBox
	{
		private static CommonBoxResult Show(string caption, string text, MessageBoxIcon icon, CommonBoxButtons buttons, CommonBoxDefaultButton defaultButton)
		{
			MessageBoxButtons b = buttons == CommonBoxButtons.OKCancel ? MessageBoxButtons.OKCancel
				: buttons == CommonBoxButtons.YesNo ? MessageBoxButtons.YesNo
				: buttons == CommonBoxButtons.YesNoCancel ? MessageBoxButtons.YesNoCancel
				: MessageBoxButtons.OK;
			MessageBoxDefaultButton d = defaultButton == CommonBoxDefaultButton.Button2 ? MessageBoxDefaultButton.Button2
				: defaultButton == CommonBoxDefaultButton.Button3 ? MessageBoxDefaultButton.Button3
				: MessageBoxDefaultButton.Button1;
			switch (MessageBox.Show(text, caption, b, icon, d))
			{
				case DialogResult.OK: return CommonBoxResult.OK;
				case DialogResult.Cancel: return CommonBoxResult.Cancel;
				case DialogResult.Yes: return CommonBoxResult.Yes;
				case DialogResult.No: return CommonBoxResult.No;
				default: return CommonBoxResult.None;
			}
		}

		public static CommonBoxResult ShowCritical(string caption, string text, Exception exception, CommonBoxButtons buttons)
		{
			return ShowCritical(caption, text, exception, buttons, CommonBoxDefaultButton.Button1);
		}

		public static CommonBoxResult ShowCritical(string caption, string text, Exception exception, CommonBoxButtons buttons, CommonBoxDefaultButton defaultButton)
		{
			return Show(caption, text, MessageBoxIcon.Error, buttons, defaultButton);
		}

		public static CommonBoxResult ShowWarning(string caption, string text, CommonBoxButtons buttons)
		{
			return Show(caption, text, MessageBoxIcon.Warning, buttons, CommonBoxDefaultButton.Button1);
		}

		public static CommonBoxResult ShowWarning(string caption, string text)
		{
			return ShowWarning(caption, text, CommonBoxButtons.OK);
		}

		public static CommonBoxResult ShowInfo(string text)
		{
			return Show(Application.ProductName, text, MessageBoxIcon.Information, CommonBoxButtons.OK, CommonBoxDefaultButton.Button1);
		}
	}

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
