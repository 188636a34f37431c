/*
 * Tests how a tree document works with the list views built on it, using NUnit. Each test builds
 * its own document, often with NewDocument, and where drawing or hit testing is involved it shows
 * a view in a real form. The tests check sorting, selection, removal, in-cell editing, expanding
 * by the glyph, the popup of a combo view, deletion through the key and the event callback, view
 * registration, the sort column range, and loading node structures. Protected view handlers are
 * reached through small subclasses or by reflection.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using Torvodex.ListControls;

namespace Torvodex.ListControls.Tests
{
	[TestFixture]
	public class ListDocTreeTests
	{
		/// <summary>
		/// Builds a document with two data columns. "beta" is added before "alpha" so that sorting
		/// has an order to change. Only beta has a button column, and its user data is "B".
		/// </summary>
		private static ListDocTree NewDocument()
		{
			ListDocTree doc = new ListDocTree(DocDataMode.Citation, 2);
			doc.RootNode.AddChild("beta", new[] { "b1", "b2" }, new[] { ColumnType.Label, ColumnType.Button }, false, 0, "B");
			doc.RootNode.AddChild("alpha", new[] { "a1", "a2" }, new[] { ColumnType.Label, ColumnType.Label }, false, 0, "A");
			return doc;
		}

		[Test]
		public void TreeViewShowsSortedRowsAndSelection()
		{
			ListDocTree doc = NewDocument();
			using (Form form = new Form { Size = new Size(400, 300) })
			{
				ListViewTree view = new ListViewTree(doc) { Dock = DockStyle.Fill, Header = true };
				// The column node returned here is the one the root column's indexer gives back
				// for the same ID 1.
				IColumnNode first = view.RootColumn.AddColumn(1, "First", 100);
				Assert.AreSame(first, view.RootColumn[1], "a data column of the document is shown once");
				form.Controls.Add(view);
				form.Show();
				// Sorting by column ID 0 orders the rows by their text: after ascending order,
				// "alpha" has moved in front of "beta".
				doc.SortColumnID = 0;
				doc.SortingOrder = SortOrder.Ascending;
				Assert.AreEqual(new[] { "alpha", "beta" }, new[] { doc.RootNode[0].Text, doc.RootNode[1].Text });

				// After the sort, index 1 holds beta, so the selection checks below expect beta's
				// user data and columns.
				ITreeNode beta = doc.RootNode[1];
				doc.SelectNode(beta.ID);
				form.Refresh();
				ITreeNodeCollection selection = doc.GetSelection();
				Assert.AreEqual(1, selection.Count);
				Assert.AreEqual("B", selection[0].UserData);
				// Column IDs start at 1 for the arrays given to AddChild, so ID 2 reads the second
				// entries: "b2" and Button.
				Assert.AreEqual("b2", ((ITreeNodeExt2)selection[0]).GetColumnText(2));
				Assert.AreEqual(ColumnType.Button, ((ITreeNodeExt2)selection[0]).GetColumnType(2));
				form.Close();
			}
		}

		[Test]
		public void RemovingANodeTakesItsChildrenAndSelection()
		{
			ListDocTree doc = NewDocument();
			ITreeNodeExt2 parent = doc.RootNode.AddChild("gamma", null, null, true, 0, null);
			ITreeNode child = parent.AddChild("child", false, 0, null);
			child.Selected = true;
			// Count includes nested nodes: beta, alpha, gamma and its child make 4.
			Assert.AreEqual(4, doc.Count);
			// Passing true removes gamma together with its child, so the count falls back to 2,
			// the selected child leaves the selection, and its ID no longer resolves.
			doc.RemoveNode(parent.ID, true);
			Assert.AreEqual(2, doc.Count);
			Assert.AreEqual(0, doc.GetSelection().Count);
			Assert.IsNull(doc.GetNode(child.ID));
		}

		/// <summary>
		/// An event callback that refuses to delete any node whose text is "keep" and records the
		/// text of every node that was deleted. Adding through the callback is always refused.
		/// </summary>
		private sealed class KeepCallback : IEventCallback
		{
			public readonly System.Collections.Generic.List<string> Deleted = new System.Collections.Generic.List<string>();
			public void SelectionChanged(ITreeNode newNode) { }
			public bool NodeAdding(ITreeNodeExt2 sourceNode, out ITreeItemData itemData, out ITreeNodeExt2 newParentNode) { itemData = null; newParentNode = null; return false; }
			public void NodeEdited(ITreeNodeExt2 node, int columnID) { }
			public bool NodeDeleting(ITreeNodeExt2 node, ref bool recursive) { return node.Text != "keep"; }
			public void NodeDeleted(ITreeNodeExt2 node) { Deleted.Add(node.Text); }
		}

		/// <summary>
		/// Opens the protected keyboard and mouse handlers of the view to the tests, and shows its
		/// cell editor.
		/// </summary>
		private sealed class KeyTree : ListViewTree
		{
			public KeyTree(ListDocTree doc) : base(doc) { }
			public void Press(Keys key) { OnKeyDown(new KeyEventArgs(key)); }

			/// <summary>Releases the left button over the middle of a row, x pixels from the view's left edge.</summary>
			public void ClickRow(ITreeNode node, int x)
			{
				Rectangle row = GetVisibleNode(node).Rect;
				// Here x is measured from the view's left edge, while PressRow below measures it
				// from the row's left edge.
				OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, x, row.Top + row.Height / 2, 0));
			}

			public TextBox Editor { get { return CellEditor; } }

			public void PressRow(ITreeNode node, int x)
			{
				Rectangle row = GetVisibleNode(node).Rect;
				// Presses at x pixels inside the row's rectangle, halfway down the row.
				OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, row.Left + x, row.Top + row.Height / 2, 0));
			}
		}

		[Test]
		public void CellClicksOpenTheColumnsSubControls()
		{
			ListDocTree doc = new ListDocTree(DocDataMode.Citation, 2) { AllowColumnEdit = true };
			KeepCallback callback = new KeepCallback();
			doc.Events = callback;
			ITreeNodeExt2 node = doc.RootNode.AddChild("row", new[] { "old", "..." }, new[] { ColumnType.Edit, ColumnType.Button }, false, 0, null);
			using (Form form = new Form { Size = new Size(500, 200) })
			{
				KeyTree view = new KeyTree(doc) { Dock = DockStyle.Fill, Header = true };
				// The click positions rely on the columns lying side by side: root 0..100, Edit
				// 100..200, Button 200..300. 250 hits the button cell and 150 hits the edit cell.
				view.RootColumn.Width = 100;
				view.RootColumn.AddColumn(1, "Edit", 100);
				view.RootColumn.AddColumn(2, "Button", 100);
				ListControlTreeEventArgs clicked = null, edited = null;
				view.ButtonSubControlClick += (s, e) => clicked = e;
				view.NodeEdited += (s, e) => edited = e;
				form.Controls.Add(view);
				form.Show();
				form.Refresh();

				view.ClickRow(node, 250);
				Assert.IsNotNull(clicked);
				Assert.AreEqual(2, clicked.CurrentColumnID);
				Assert.AreSame(node, clicked.Node);

				view.ClickRow(node, 150);
				Assert.IsNotNull(view.Editor, "the edit cell opens a text box");
				view.Editor.Text = "new";
				view.Editor.Focus();
				// Enter closes the editor, writes its text into column 1 and raises NodeEdited for
				// that column.
				SendKeysTo(view.Editor, Keys.Enter);
				Assert.IsNull(view.Editor);
				Assert.AreEqual("new", node.GetColumnText(1));
				Assert.AreEqual(1, edited.CurrentColumnID);

				// With editing turned off on the document, the same click must leave the editor
				// closed.
				doc.AllowColumnEdit = false;
				view.ClickRow(node, 150);
				Assert.IsNull(view.Editor, "no editing where the document does not allow it");
				form.Close();
			}
		}

		[Test]
		public void ClickOnTheGlyphOfANestedParentExpandsItWithoutRootTreeLines()
		{
			ListDocTree doc = new ListDocTree();
			ITreeNodeExt2 top = doc.RootNode.AddChild("top", null, null, true, 0, null);
			ITreeNodeExt2 nested = top.AddChild("nested", null, null, true, 0, null);
			nested.AddChild("leaf", false, 0, null);
			// top is opened so that nested has a visible row to press.
			top.Opened = true;
			using (Form form = new Form { Size = new Size(300, 200) })
			{
				KeyTree view = new KeyTree(doc) { Dock = DockStyle.Fill, TreeLinesForRootItem = false };
				form.Controls.Add(view);
				form.Show();
				form.Refresh();
				// Pressing 3 pixels into nested's row has to hit its expand glyph even though the
				// root level draws no tree lines.
				view.PressRow(nested, 3);
				Assert.IsTrue(nested.Opened);
				form.Close();
			}
		}

		[Test]
		public void EnterOnAHighlightedNodeThatCannotBeChosenOpensThatNodeInThePopup()
		{
			ListDocTree doc = new ListDocTree();
			ITreeNode chosen = doc.RootNode.AddChild("chosen", true, 0, null);
			chosen.AddChild("c", false, 0, null);
			ITreeNode locked = doc.RootNode.AddChild("locked", true, 0, null);
			locked.AddChild("l", false, 0, null);
			locked.Disabled = true;
			// chosen is the current selection; locked is disabled, so it cannot be chosen.
			chosen.Selected = true;
			using (Form form = new Form { Size = new Size(300, 200) })
			{
				ListViewCombo combo = new ListViewCombo(doc);
				form.Controls.Add(combo);
				form.Show();
				combo.ShowPopup();
				// ShowPopup opens a single ContainerForm whose first control is the popup list.
				Control popup = System.Windows.Forms.Application.OpenForms.OfType<ContainerForm>().Single().Controls[0];
				// Calls the popup's private SelectNode through reflection to move the highlight to
				// locked, without selecting it.
				popup.GetType().GetMethod("SelectNode", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic, null, new[] { typeof(ITreeNode), typeof(int), typeof(bool) }, null).Invoke(popup, new object[] { locked, 0, true });
				SendKeysTo(popup, Keys.Enter);
				Assert.IsTrue(locked.Opened, "the highlighted node opens");
				Assert.IsFalse(chosen.Opened);
				form.Close();
			}
		}

		/// <summary>
		/// Raises KeyDown on a control by calling its protected OnKeyDown directly, so no focus or
		/// message loop is needed.
		/// </summary>
		private static void SendKeysTo(Control control, Keys key)
		{
			typeof(Control).GetMethod("OnKeyDown", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
				.Invoke(control, new object[] { new KeyEventArgs(key) });
		}

		[Test]
		public void DeleteKeyRemovesSelectedNodesTheCallbackAllows()
		{
			ListDocTree doc = NewDocument();
			KeepCallback callback = new KeepCallback();
			doc.Events = callback;
			ITreeNode keep = doc.RootNode.AddChild("keep", false, 0, null);
			int deletedEvents = 0;
			using (KeyTree view = new KeyTree(doc))
			{
				view.NodeDeleted += (s, e) => ++deletedEvents;
				// No sort has run, so index 0 is still beta. Together with keep, two nodes are
				// selected.
				doc.RootNode[0].Selected = true;
				keep.Selected = true;
				view.Press(Keys.Delete);
				// Deleting is off by default, so the first Delete press changes nothing: beta,
				// alpha and keep remain.
				Assert.AreEqual(3, doc.Count, "nothing is deleted while deleting is not allowed");

				doc.AllowNodeDeleting = true;
				// Now the callback refuses keep, so only beta is removed, with one NodeDeleted
				// event.
				view.Press(Keys.Delete);
			}
			Assert.AreEqual(new[] { "beta" }, callback.Deleted.ToArray());
			Assert.AreEqual(1, deletedEvents);
			Assert.AreEqual(new[] { "alpha", "keep" }, Enumerable.Range(0, doc.RootNode.ChildCount).Select(i => doc.RootNode[i].Text).ToArray());
		}

		[Test]
		public void UnregisteringAnEarlierViewKeepsTheCurrentView()
		{
			ListDocTree doc = NewDocument();
			using (ListViewBox first = new ListViewBox())
			using (ListViewBox second = new ListViewBox())
			{
				// Both views are registered and second is made current. Removing the other view
				// must leave second current, and removing second clears it.
				doc.RegisterView(first, null);
				doc.RegisterView(second, null);
				doc.CurrentView = second;
				doc.UnregisterView(first);
				Assert.AreSame(second, doc.CurrentView);
				doc.UnregisterView(second);
				Assert.IsNull(doc.CurrentView);
			}
		}

		[Test]
		public void SortColumnMustBeAColumnOfTheDocument()
		{
			ListDocTree doc = NewDocument();
			// The document has columns 0..2, so 7 throws while 2 is accepted.
			Assert.Throws<ArgumentOutOfRangeException>(() => doc.SortColumnID = 7);
			doc.SortColumnID = 2;
			// Sorting column 2 in descending order puts "b2" ahead of "a2", so beta comes first.
			doc.SortingOrder = SortOrder.Descending;
			Assert.AreEqual("b2", ((ITreeNodeExt)doc.RootNode[0]).GetColumnText(2));
		}

		[Test]
		public void NodesStructureUsesSharedSubControlsAndRejectsUnknownOnes()
		{
			ListDocTree doc = new ListDocTree(DocDataMode.Internal, 1) { AllowSubControls = true, ShareSubControls = true };
			// A combo box registered in the shared set. Its ID is what items refer to in
			// SubControlIDs.
			ISubControlData combo = doc.GetSharedControls().AddSubControl(ColumnType.ComboBox, new[] { "x", "y" });
			TreeItemDataExt2[] items =
			{
				new TreeItemDataExt2 { Text = "top", Level = 0, ColumnTexts = new[] { "x" }, SubControlIDs = new[] { combo.ID } },
				new TreeItemDataExt2 { Text = "sub", Level = 1, ColumnTexts = new[] { "plain" }, SubControlIDs = new[] { -1 } },
			};
			// Levels 0 then 1 make "sub" a child of "top". top's column takes the shared combo's
			// type, and sub keeps its plain text with ID -1.
			Assert.IsTrue(doc.AddNodesStructure(items));
			Assert.AreEqual(ColumnType.ComboBox, ((ITreeNodeExt2)doc.RootNode[0]).GetColumnType(1));
			Assert.AreEqual("plain", ((ITreeNodeExt)doc.RootNode[0][0]).GetColumnText(1));

			items[1].SubControlIDs = new[] { 99 };
			// ID 99 was never registered, so loading throws ArgumentOutOfRangeException.
			Assert.Throws<ArgumentOutOfRangeException>(() => doc.AddNodesStructure(items));
		}

		[Test]
		public void NodesStructureRejectsAnItemThatSkipsALevel()
		{
			ListDocTree doc = new ListDocTree(DocDataMode.Internal, 1) { AllowSubControls = true, ShareSubControls = true };
			TreeItemDataExt2[] items =
			{
				new TreeItemDataExt2 { Text = "top", Level = 0, ColumnTexts = new[] { "a" }, SubControlIDs = new[] { -1 } },
				new TreeItemDataExt2 { Text = "deep", Level = 2, ColumnTexts = new[] { "b" }, SubControlIDs = new[] { -1 } },
			};
			// Level 2 directly after level 0 skips a level, so ArgumentException is thrown.
			Assert.Throws<ArgumentException>(() => doc.AddNodesStructure(items));
		}
	}
}
