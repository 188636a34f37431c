/*
 * Checks that a visual-framework XML definition, loaded by the Configurator into a new project, is
 * stored in the repository. The definition goes through a temporary file, and a second session
 * reads back the stored framework with its menus, toolbar, tree node and status bar item.
 */
using System;
using System.IO;
using AlnoLix.Tree.VFPump;
using NUnit.Framework;

namespace AlnoLix.Tree.Tests
{
	[TestFixture]
	public class VFPumpTests
	{
		private const string Definition =
			"<visualframework>" +
			"<version>2.1.0.0</version>" +
			"<name><en>Controlling</en><de>Controlling DE</de></name>" +
			"<menus><vf-menu id=\"1\" description=\"File\"><name><en>File</en></name>" +
			"<vf-menu-item description=\"open\"><name><en>Open</en></name><actions><action subsystem=\"1\" action=\"2\"/></actions><shortcut><key>Ctrl+O</key></shortcut></vf-menu-item>" +
			"<vf-menu-item-seperator/>" +
			"<vf-menu-item description=\"exit\"><name><en>Exit</en></name><actions/></vf-menu-item>" +
			"</vf-menu></menus>" +
			"<toolbars><vf-toolbar id=\"3\" description=\"Edit\"><name><en>Edit</en></name></vf-toolbar></toolbars>" +
			"<tree><vf-tree-node subsystem=\"1\" action=\"5\" query=\"select 1\"><name><en>Reports</en></name></vf-tree-node></tree>" +
			"<statusbar><vf-statusbar-item type=\"Clock\"/></statusbar>" +
			"</visualframework>";

		[Test]
		public void VisualFrameworkXmlIsPumpedIntoTheRepository()
		{
			string file = Path.Combine(Path.GetTempPath(), "vfpump-" + Guid.NewGuid() + ".xml");
			File.WriteAllText(file, Definition);
			try
			{
				Root root = TreeDatabase.Open();
				Project project = root.Projects.Add();
				project.Name = "VF " + Guid.NewGuid();
				// Checks in the new project so that the second session below can find it by its
				// identification; the random name keeps repeated runs apart.
				project.Checkin(true);

				Configurator configurator = new Configurator(Path.GetTempPath());
				VisualFramework loaded = configurator.Load(project, file);
				Assert.That(configurator.Version, Is.EqualTo("2.1.0.0"));

				// A separate session reads what is in the database, not the objects the first
				// session built.
				Root other = TreeDatabase.Open();
				VisualFramework vf = other.Projects[project.Identification()].VisualFrameworks["Controlling"];
				Assert.That(vf, Is.Not.Null);
				Assert.That(vf.Identification(), Is.EqualTo(loaded.Identification()));
				Assert.That(vf.VisualFrameworkMenus.Count, Is.EqualTo(1));
				VisualFrameworkMenu menu = vf.VisualFrameworkMenus["File"];
				// Open, the separator and Exit make three items; Exit counts even though its
				// actions element is empty.
				Assert.That(menu.VisualFrameworkMenuItems.Count, Is.EqualTo(3));
				int separators = 0;
				foreach (VisualFrameworkMenuItem item in menu.VisualFrameworkMenuItems)
				{
					if (item.IsSeparator)
						separators++;
				}
				Assert.That(separators, Is.EqualTo(1));
				// The toolbar is keyed by its id and description joined with a dot: id 3 and
				// "Edit" give "3.Edit".
				Assert.That(vf.VisualFrameworkToolBars["3.Edit"], Is.Not.Null);
				Assert.That(vf.VisualFrameworkTreeNodes.Count, Is.EqualTo(1));
				Assert.That(vf.VisualFrameworkStatusBarItems.Count, Is.EqualTo(1));
			}
			finally
			{
				File.Delete(file);
			}
		}
	}
}
