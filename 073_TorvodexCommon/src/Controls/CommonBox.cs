// Missing from the tree: the product's message boxes, which the administration snap-in (074) and
// the TelteVo login control (050) show.
using System;
using System.Windows.Forms;

namespace Torvodex.Common.Controls
{
	/// <summary>
	/// Show maps each value to the Windows Forms button set of the same name. OK is also its
	/// fallback, so a value outside the four named ones shows a single OK button.
	/// </summary>
	public enum CommonBoxButtons { OK, OKCancel, YesNo, YesNoCancel }
	public enum CommonBoxDefaultButton { Button1, Button2, Button3 }
	public enum CommonBoxResult { None, OK, Cancel, Yes, No }

	/// <summary>The product's message boxes.</summary>
	public static class CommonBox
	{
		/// <summary>
		/// Every public method ends here. It translates the product's button and default-button
		/// choices to Windows Forms, shows a modal box and translates the answer back to
		/// CommonBoxResult.
		/// </summary>
		private static CommonBoxResult Show(string caption, string text, MessageBoxIcon icon, CommonBoxButtons buttons, CommonBoxDefaultButton defaultButton)
		{
			MessageBoxButtons b = buttons == CommonBoxButtons.OKCancel ? MessageBoxButtons.OKCancel
				: buttons == CommonBoxButtons.YesNo ? MessageBoxButtons.YesNo
				: buttons == CommonBoxButtons.YesNoCancel ? MessageBoxButtons.YesNoCancel
				: MessageBoxButtons.OK;
			MessageBoxDefaultButton d = defaultButton == CommonBoxDefaultButton.Button2 ? MessageBoxDefaultButton.Button2
				: defaultButton == CommonBoxDefaultButton.Button3 ? MessageBoxDefaultButton.Button3
				: MessageBoxDefaultButton.Button1;
			// MessageBox.Show takes the text before the caption, the reverse of this method's
			// parameter order.
			switch (MessageBox.Show(text, caption, b, icon, d))
			{
				case DialogResult.OK: return CommonBoxResult.OK;
				case DialogResult.Cancel: return CommonBoxResult.Cancel;
				case DialogResult.Yes: return CommonBoxResult.Yes;
				case DialogResult.No: return CommonBoxResult.No;
				// Results that the four button sets cannot produce, such as Abort, Retry or
				// Ignore, come back as None.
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
			// The caption is the running application's product name, which Windows Forms reads
			// from its assembly attributes.
			return Show(Application.ProductName, text, MessageBoxIcon.Information, CommonBoxButtons.OK, CommonBoxDefaultButton.Button1);
		}
	}
}
