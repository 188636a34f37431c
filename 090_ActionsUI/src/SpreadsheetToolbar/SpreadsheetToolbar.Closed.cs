using System;

namespace SpreadsheetToolbar
{
	internal abstract unsafe partial class ToolbarHelper
	{
		/// <summary>The user closed the tool window: the subclass drops its controls and the host is told.</summary>
		private void onClosed(object sender, EventArgs e)
		{
			onClosedForm();
			_callbacks->OnToolbarClosed();
		}
	}
}
