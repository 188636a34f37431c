/*
 * Tests the view's type-to-search: typed letters build up a prefix, and the first row whose text
 * starts with it is selected. A key is reported as handled only while some row matches, and a miss
 * leaves the selection where it was.
 */
using System.Drawing;
using System.Windows.Forms;
using NUnit.Framework;

namespace Torvodex.ListControls.Tests
{
	[TestFixture]
	public class QuickSearchTests
	{
		/// <summary>A tree view that the test types into, as the keyboard would.</summary>
		private sealed class TypedTree : ListViewTree
		{
			public TypedTree(ListDocTree doc) : base(doc) { }

			/// <summary>
			/// Sends one character through the protected OnKeyPress and reports whether the view
			/// took it.
			/// </summary>
			public bool Type(char c)
			{
				KeyPressEventArgs e = new KeyPressEventArgs(c);
				OnKeyPress(e);
				return e.Handled;
			}
		}

		[Test]
		public void TypingSelectsTheFirstRowStartingWithTheTypedLetters()
		{
			ListDocTree doc = new ListDocTree();
			doc.RootNode.AddChild("Budget", false, 0, null);
			doc.RootNode.AddChild("Sales", false, 0, null);
			doc.RootNode.AddChild("Salaries", false, 0, null);
			using (Form form = new Form { Size = new Size(300, 200) })
			{
				TypedTree view = new TypedTree(doc) { Dock = DockStyle.Fill };
				form.Controls.Add(view);
				form.Show();

				Assert.IsTrue(view.Type('s'));
				Assert.IsTrue(doc.RootNode[1].Selected, "'s' selects Sales");
				// "sala" no longer matches Sales, so the selection moves on to Salaries, the next
				// row that starts with it.
				Assert.IsTrue(view.Type('a'));
				Assert.IsTrue(view.Type('l'));
				Assert.IsTrue(view.Type('a'));
				Assert.IsTrue(doc.RootNode[2].Selected, "'sala' goes on to Salaries");
				Assert.IsFalse(doc.RootNode[1].Selected);
				Assert.IsFalse(view.Type('x'), "no row starts with 'salax': the key is not taken");
				Assert.IsTrue(doc.RootNode[2].Selected);
			}
		}
	}
}
