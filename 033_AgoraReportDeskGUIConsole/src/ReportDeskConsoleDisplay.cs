/*
 * Builds and refreshes the console tree of report nodes the user can see. Loading is lazy: each
 * built node gets a display-only "Loading..." child when it has visible stored children or dynamic
 * children, and that placeholder is cleared when the node is populated. Populating reads a node's
 * stored children and adds the visible ones, folders first. Titles that occur more than once get
 * the creator's name appended, and a non-root node's document can then add dynamic children.
 * Errors from data or document lookups mostly skip the affected item rather than stop the whole
 * tree.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using Agora.Console;
using Agora.Needle;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;

namespace Agora.ReportDesk.GUI.Console 
{
    /// <summary>
    /// This class builds the Console with the categories,
    /// reports, custom output, etc. that the ReportDesk user has
    /// access to.
    /// </summary>
    public sealed class ReportDeskConsoleDisplay
    {

        /// <summary>
        /// Rebuilds an existing report node: clearing first drops any "Loading..." placeholder.
        /// Passing the node's own id and category lets its document add dynamic children
        /// afterwards.
        /// </summary>
        public static void populateFromNode(ReportDeskTreeNode parent, ReportDeskUser user, ReportDeskConsole console)
        {
            parent.ChildClear();
            populateFromNode(parent, parent.NodeID, parent.Category, user, console);
        }

        /// <summary>
        /// Root overload: populates with id 0 and category 0, so the dynamic-children step in the
        /// private overload is skipped.
        /// </summary>
        public static void populateFromNode(ConsoleTreeItem parent, ReportDeskUser user, ReportDeskConsole console)
        {
            parent.ChildClear();
            populateFromNode(parent, 0, 0, user, console);
        }

        /// <summary>
        /// Adds one node without re-reading its siblings, so folder ordering and the
        /// duplicate-title suffix are not applied to it.
        /// </summary>
        public static void addNewChild(ConsoleTreeItem parent, ReportDeskNode node, ReportDeskUser user, ReportDeskConsole console)
        {
            parent.ChildAdd(buildReportDeskTreeNode(node, user, console));
            console.ConsoleDetails.TreeUpdateAtNode(parent);
        }

        public static void removeTreeItem(ConsoleTreeItem item, ReportDeskConsole console)
        {
            removeTreeItem(item, console, false);
        }

        /// <summary>
        /// Passing noRefresh as true lets a caller remove several items and redraw the tree once
        /// itself.
        /// </summary>
        public static void removeTreeItem(ConsoleTreeItem item, ReportDeskConsole console, bool noRefresh)
        {
            item.Parent.ChildRemove(item);
            if (!noRefresh)
            {
                console.ConsoleDetails.TreeUpdateAtNode(item.Parent);
            }
        }

        /// <summary>
        /// Any exception from repopulating or redrawing is caught and returned inside the
        /// ReportDeskResult rather than thrown to the caller.
        /// </summary>
        public static ReportDeskResult refreshNode(ReportDeskTreeNode treeNode, ReportDeskUser user, ReportDeskConsole console)
        {
            try
            {
                populateFromNode(treeNode, user, console);
                console.ConsoleDetails.TreeUpdateAtNode(treeNode);
                return new ReportDeskResult();
            }
            catch (Exception e)
            {
                return new ReportDeskResult(e);
            }
        }

        private static void populateFromNode(ConsoleTreeItem parent, int nodeID, int category, ReportDeskUser user, ReportDeskConsole console) 
        {
            // Only the stored children of nodeID; visibility is checked per node below, and
            // dynamic children are added at the end.
            List<ReportDeskNode> nodes = ReportDeskData.GetChildNodes(nodeID, user, ReportDeskSecurity.SecurityModes.NoRecursion);

            // add the category 100000 nodes first, then all others
            ReportDeskTreeNode currentNode = null;
            // Titles are kept as ",title," entries so a lookup matches a whole entry: after adding
            // "Sales", "Sales" and "Costs", guids is ",Sales,,Sales,,Costs," and defaultFirstGuids
            // is ",Sales,".
            string guids = "";
            string defaultFirstGuids = "";
            bool defaultFirst = true;
            // Runs exactly two passes: the first, with defaultFirst true, adds only
            // folder-category nodes; the second adds every other node and then breaks.
            while (true)
            {
                for (int n=0; n<nodes.Count; n++)
                {
                    if (nodes[n].Category == ReportDeskFolder.CATEGORY)
                    {
                        if (!defaultFirst)
                        { continue; }
                    }
                    else
                    {
                        if (defaultFirst)
                        { continue; }
                    }
                    // verify that document is visible
                    try
                    {
                        // A document that throws while checking visibility is treated as hidden,
                        // so that node is skipped.
                        if (!ReportDeskDocuments.getDocument(nodes[n].Category).GetIsVisible(nodes[n], "", user))
                        { continue; }
                    }
                    catch (Exception x)
                    {
                        continue;
                    }
                    try
                    {
                        currentNode = buildReportDeskTreeNode(nodes[n], user, console);
                        parent.ChildAdd(currentNode);
                        // A title already in guids is a duplicate; titles are compared across both
                        // passes, so a folder and a report with the same title both count.
                        if (guids.IndexOf("," + currentNode.Text + ",") != -1)
                        {
                            defaultFirstGuids = defaultFirstGuids + "," + currentNode.Text + ",";
                        }
                        guids = guids + "," + currentNode.Text + ",";
                    }
                    catch (Exception x) { }
                }

                if (!defaultFirst)
                {
                    break;
                }
                defaultFirst = false;
            }

            // append the creator's name to the titles that occur more than once
            ReportDeskNode node = null;
            ReportDeskAttribute attrib = null;
            // Walks all children added above; each whose text is a duplicate gets " (creator)"
            // appended, so both "Sales" nodes are renamed and "Costs" is not.
            if (defaultFirstGuids != "")
            {
                for (int n = 0; n < parent.ChildCount(); n++)
                {
                    currentNode = parent.ChildGet(n) as ReportDeskTreeNode;
                    if (defaultFirstGuids.IndexOf("," + currentNode.Text + ",") != -1)
                    {
                        try
                        {
                            // The node is read again to fetch its "Created By" attribute; if that
                            // fails, the title is left unchanged.
                            node = ReportDeskData.GetNode(currentNode.NodeID, currentNode.Category, user, ReportDeskSecurity.SecurityModes.NoRecursion);
                            attrib = ReportDeskData.GetAttribute(node, "Created By", user);
                            currentNode.Text = currentNode.Text + " (" + attrib.Value + ")";
                        }
                        catch (Exception x) { }
                    }
                }
            }

            // Dynamic children are appended after the stored ones, without the visibility check or
            // duplicate-title handling.
            if (nodeID != 0) 
            {
                ReportDeskBaseDocument doc = ReportDeskDocuments.getDocument(category);
                if (doc.SupportsDynamicItems)
                {
                    nodes = doc.GetDynamicChildren(nodeID, user);
                    for (int n = 0; n < nodes.Count; n++)
                    {
                        try
                        {
                            parent.ChildAdd(buildReportDeskTreeNode(nodes[n], user, console));
                        }
                        catch (Exception e) { }
                    }
                }
            }
        }

        /// <summary>
        /// This method builds the tree node with its icon and,
        /// if it has children, a placeholder child.
        /// </summary>
        /// <param name="node"></param>
        /// <param name="user"></param>
        /// <param name="console"></param>
        /// <returns></returns>
        private static ReportDeskTreeNode buildReportDeskTreeNode(ReportDeskNode node, ReportDeskUser user, ReportDeskConsole console)
        {
            ReportDeskTreeNode treeNode = new ReportDeskTreeNode(node.NodeID, node.Category, node.Title, console);
            treeNode.IsExpanded = false;

            ReportDeskBaseDocument doc = null;

            // get the image to associate with this node
            try
            {
                doc = ReportDeskDocuments.getDocument(node.Category);
                // Icons are cached by store key: the first node with a key adds its icon to the
                // console's list and registers the index, and later nodes reuse that index.
                string imageKey = doc.GetIconStoreKey(node, user);
                int imageIndex = 0;
                if (ReportDeskDocuments.containsImage(imageKey))
                {
                    imageIndex = ReportDeskDocuments.getRegisteredImage(imageKey);
                }
                else
                {
                    try
                    {
                        Icon icon = doc.GetIcon(node, user);
                        // A missing or failing icon falls back to index 0.
                        if (icon == null)
                        { imageIndex = 0; }
                        else
                        {
                            imageIndex = console.ConsoleDetails.TreeNodeIconAdd(icon);
                            ReportDeskDocuments.registerImage(imageKey, imageIndex);
                        }
                    }
                    catch (Exception x)
                    {
                        imageIndex = 0;
                    }
                }
                // The same index is used for all three states, so the icon does not change on
                // expand or collapse.
                treeNode.Icon.IconIndexExpanded = imageIndex;
                treeNode.Icon.IconIndexExpandedNot = imageIndex;
                treeNode.Icon.IconIndexNoChildren = imageIndex;
            // if for any reason the icon fails, no worries mate!
            }
            catch (Exception e)
            { }

            // add a placeholder child if any stored child is visible
            List<ReportDeskNode> children = ReportDeskData.GetChildNodes(node.NodeID, user, ReportDeskSecurity.SecurityModes.NoRecursion);
            for (int i = 0; i < children.Count; i++)
            {
                try
                {
                    if (ReportDeskDocuments.getDocument(children[i].Category).GetIsVisible(children[i], "", user))
                    {
                        treeNode.ChildAdd(new ReportDeskTreeNode(-1, -1, "Loading...", console)); // just in case
                        return treeNode; // don't keep going if we expand
                    }
                }
                catch (Exception e) 
                {
                }
            }

            // no stored children, but check for dynamic children
            if (doc.SupportsDynamicItems && doc.GetHasDynamicChildren(node.NodeID, user))
            {
                treeNode.ChildAdd(new ReportDeskTreeNode(-1, -1, "Loading...", console)); // just in case
                return treeNode; // don't keep going if we expand
            }
            return treeNode;
        }
    }
}
