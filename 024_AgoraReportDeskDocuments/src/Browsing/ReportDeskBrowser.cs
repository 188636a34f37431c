/*
 * Shows a modal node-browser dialog and returns the chosen node ID. Only a Cancel result throws,
 * with the message "Cancelled".
 */
using System;
using Agora.ReportDesk.Data;

namespace Agora.ReportDesk.Documents.Browsing
{
	public class ReportDeskBrowser
	{
		public static int BrowseForItem(string title, int[] categorys, int rootNodeID, ReportDeskUser user)
		{
			frmNodeBrowser f = new frmNodeBrowser(title, categorys, rootNodeID, user);

			if(f.ShowDialog() == System.Windows.Forms.DialogResult.Cancel)
				throw new Exception("Cancelled");

			return f.SelectedNodeID;
		}
	}
}
