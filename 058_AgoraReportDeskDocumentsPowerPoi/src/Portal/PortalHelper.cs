/*
 * Resolves a PowerPoint node from portal query-string parameters and builds the query-string
 * fragments that lead back to that node. A presentation file is addressed by its node ID. A
 * published slide is addressed by a relative mount point (RMP) plus its Code. The tree variants
 * add an index suffix to each key so that several tree entries can share one query string. The
 * resolvers and URL builders are matched pairs: the keys written by GenerateTreeURL and GetNodeURL
 * are the keys read back by ResolveTreeNode and ResolveNode.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Specialized;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents;

namespace Agora.ReportDesk.Documents.PowerPoint.Portal
{
	internal class PortalHelper : ReportDeskPortalHelperHandler
	{
		#region Private Variables

		public event PortalPropertiesChangedHandler PortalPropertiesChanged;

		#endregion
		#region Public Constants

		public const string KEY_RMP = "RMP";
		public const string KEY_CODE = "Code";
		public const string KEY_PPNODEID = "PPNodeID";

		#endregion
		#region Static Interface Functions

		/// <summary>
		/// Malformed or missing parameters throw here, unlike ResolveNode, which returns a failed
		/// result instead.
		/// </summary>
		public static ReportDeskNode ResolveTreeNode(NameValueCollection queryString, ReportDeskUser user, int index)
		{
			//1. Check For PPNodeID
			string PPNodeID = queryString["TreePPNodeID" + index];
			// A node ID takes precedence; the RMP and Code keys are only read when no ID is
			// present.
			if (PPNodeID != null)
			{
				int nodeID = 0;
				if (int.TryParse(PPNodeID, out nodeID))
					return ReportDeskData.GetNode(nodeID, PowerPointDocumentHandler.CATEGORY, user, ReportDeskSecurity.SecurityModes.Read);
				else
					throw new Exception("Tree Node ID Not A Valid Integer");
			}

			//2. Check For Keys
			string strRMP = queryString["TreeRMP" + index];
			if (strRMP == null)
				throw new Exception("Missing Tree Relative Mount Point Information");

			int RMP = 0;
			if (!int.TryParse(strRMP, out RMP))
				throw new Exception("Relative Mount Point Not A Valid Integer");

			// Doubling single quotes lets the code sit inside the quoted literal that FindNode
			// matches against, with the RMP matched against Link2ID.
			string strCode = queryString["TreeCode" + index];
			if (strCode == null)
				throw new Exception("Missing Tree Code Information");

			//3. Find Node
			return ReportDeskData.FindNode(PowerPointDocumentHandler.CATEGORY, 
				new string[] { "Link2ID", KEY_CODE },
				new string[] { "=", "=" },
				new string[] { RMP.ToString(), "N'" + strCode.Replace("'", "''") + "'" },
				user, ReportDeskSecurity.SecurityModes.Read);
		}

		/// <summary>
		/// For example, index 3 gives "&amp;TreePPNodeID3=42" for presentation node 42, and
		/// "&amp;TreeRMP3=42&amp;TreeCode3=Slide2" for a slide under parent 42; any other type
		/// gives an empty string.
		/// </summary>
		public static string GenerateTreeURL(ReportDeskNode node, int index)
		{
			switch (node.NodeType)
			{
				case (int)PowerPointDocumentHandler.PowerPointNodeTypes.PresenationFile:
					return "&TreePPNodeID" + index + "=" + node.NodeID;

				case (int)PowerPointDocumentHandler.PowerPointNodeTypes.PublishedSlide:
					return "&TreeRMP" + index + "=" + node.ParentID + "&TreeCode" + index + "=" + node.Code;

				default:
                    return "";
			}
		}

		public string GetPortalTreeReferenceURLPart(ReportDeskNode node, int index)
		{
			return GenerateTreeURL(node, index);
		}

		/// <summary>
		/// Uses the same lookup order as ResolveTreeNode but with unsuffixed keys, and reports
		/// problems as a failed ReportDeskResult rather than throwing.
		/// </summary>
		public static ReportDeskResult ResolveNode(NameValueCollection queryString, ReportDeskUser user, int pageAcross, int pageDown)
		{
			try
			{
				//1. Check For PPNodeID
				string PPNodeID = queryString[KEY_PPNODEID];
				if (PPNodeID != null)
				{
					int nodeID = 0;
					if (int.TryParse(PPNodeID, out nodeID))
						return new ReportDeskResult(ReportDeskData.GetNode(nodeID, PowerPointDocumentHandler.CATEGORY, user, ReportDeskSecurity.SecurityModes.Read));
					else
						return new ReportDeskResult("Node ID Is Not Valid Integer");
				}

				//2. Check For Keys
				string strRMP = queryString[KEY_RMP];
				if (strRMP == null)
					return new ReportDeskResult("Relative Mount Point Not Found In Query String");

                int RMP = 0;
				if (!int.TryParse(strRMP, out RMP))
					return new ReportDeskResult("Relative Mount Point Value Not A Valid Integer");

				string strCode = queryString[KEY_CODE];
				if (strCode == null)
					return new ReportDeskResult("Code Not Found In Query String");

				//3. Find Node
				return new ReportDeskResult(ReportDeskData.FindNode(PowerPointDocumentHandler.CATEGORY, 
					new string[] { "Link2ID", KEY_CODE },
					new string[] { "=", "=" },
					new string[] { RMP.ToString(), "'" + strCode.Replace("'", "''") + "'" },
					user, ReportDeskSecurity.SecurityModes.Read));
			}
			catch (Exception ex)
			{
				// Exceptions from the data layer are wrapped as well, so callers must check
				// Success before using the node.
				return new ReportDeskResult(ex);
			}
		}

		/// <summary>
		/// For example, "&amp;PPNodeID=42" for a presentation, or "&amp;RMP=42&amp;Code=Slide2" for
		/// a slide.
		/// </summary>
		public static string GetNodeURL(ReportDeskNode node)
		{
			switch (node.NodeType)
			{
				case (int)PowerPointDocumentHandler.PowerPointNodeTypes.PresenationFile:
					return "&PPNodeID=" + node.NodeID;

				case (int)PowerPointDocumentHandler.PowerPointNodeTypes.PublishedSlide:
					return "&RMP=" + node.ParentID + "&Code=" + node.Code;
				default:
                    return "";
			}
		}

		public string GetPortalURLAddition(ReportDeskNode node)
		{
			return GetNodeURL(node);
		}

		/// <summary>
		/// This handler offers no extra portal panel, so the panel is null and the title is empty.
		/// </summary>
		public bool GetRequiresPortalHelperPanel() { return false; }
		public Panel GetPortalHelperPanel() { return null; }
		public string GetPortalHelperTitle() { return ""; }

		#endregion
	}
}
