/*
 * NUnit tests that run the object tree (Root, Project, Model and their child collections) against
 * a live database opened through TreeDatabase. Most tests save through one Root and read back
 * through a fresh Root, so the asserts check stored rows rather than objects held in memory.
 * Objects follow a checkout, edit, checkin cycle. The first checkin of a new member writes version
 * 1, and each later change that is checked in adds a version, which the history collections are
 * then queried by. Names carry a Guid suffix so lookups by name cannot hit rows left by earlier
 * runs.
 */
using System;
using MySqlConnector;
using NUnit.Framework;

namespace AlnoLix.Tree.Tests
{
	[TestFixture]
	public class RepositoryTests
	{
		/// <summary>
		/// Adds, names and checks in a project so it exists in storage before the test builds on
		/// it. Callers pass a unique name because later lookups such as Projects[name] go by name.
		/// </summary>
		private static Project NewProject(Root root, string name)
		{
			Project project = root.Projects.Add();
			project.Name = name;
			project.Checkin(true);
			return project;
		}

		[Test]
		public void EntityWithChildCollectionAndHistoryIsWrittenAndReadBack()
		{
			// The Guid suffix keeps Projects[name] below from matching a project saved by an
			// earlier run.
			string name = "Sales " + Guid.NewGuid();
			Root root = TreeDatabase.Open();
			Project project = NewProject(root, name);
			ProjectLanguage language = project.ProjectLanguages.Add();
			language.Name = "English";
			language.Culture = "en-US";
			language.Checkin(true);

			// The project must be checked out again before it can be edited. The checkin that
			// follows becomes version 2.
			Assert.That(project.Checkout(true), Is.True);
			project.Description = "second version";
			Assert.That(project.Checkin(true), Is.True);

			// A second Root does not share objects with root, so what it reads comes from the
			// database.
			Root other = TreeDatabase.Open();
			Project read = other.Projects[name];
			Assert.That(read, Is.Not.Null);
			Assert.That(read.Identification(), Is.EqualTo(project.Identification()));
			Assert.That(read.Description, Is.EqualTo("second version"));
			Assert.That(read.ProjectLanguages.Count, Is.EqualTo(1));
			Assert.That(read.ProjectLanguages["English"].Culture, Is.EqualTo("en-US"));

			ProjectHistories history = read.History;
			// Two versions are expected: the creating checkin and the Description change. Version
			// 1 was saved before any description was set, so its Description is null.
			Assert.That(history.Count, Is.EqualTo(2));
			Assert.That(history.GetHistoryByVersion(1).Description, Is.Null);
			Assert.That(history.GetHistoryByVersion(2).Description, Is.EqualTo("second version"));
			Assert.That(history.GetHistoryByVersion(2).Name, Is.EqualTo(name));
		}

		/// <summary>
		/// Like NewProject, but the name is generated, so callers identify the model by its
		/// Identification().
		/// </summary>
		private static Model NewModel(Project project)
		{
			Model model = project.Models.Add();
			model.Name = "Model " + Guid.NewGuid();
			model.Checkin(true);
			return model;
		}

		[Test]
		public void ARelationReadAfterARefreshFollowsTheStoredRow()
		{
			Project project = NewProject(TreeDatabase.Open(), "Moved " + Guid.NewGuid());
			Model first = NewModel(project);
			Model second = NewModel(project);
			ModelRule rule = first.ModelRules.Add();
			rule.Name = "Margin";
			rule.Checkin(true);

			// The rule is loaded through a separate Root. Setting IDModel to the second model
			// moves the rule there in storage, while rule in the first session still holds the old
			// row.
			ModelRule moved = TreeDatabase.Open().Projects[project.Identification()].Models[first.Identification()].ModelRules[rule.Identification()];
			moved.Checkout(true);
			moved.IDModel = second.Identification();
			Assert.That(moved.Checkin(true), Is.True);

			// ForceRefresh rereads the stored row, so rule.Model follows the new IDModel and
			// resolves to second instead of first.
			rule.ForceRefresh();
			Assert.That(rule.Model.Identification(), Is.EqualTo(second.Identification()));
		}

		[Test]
		public void AnExtendedPropertyOfAModelVersionIsFoundByName()
		{
			Model model = NewModel(NewProject(TreeDatabase.Open(), "Properties " + Guid.NewGuid()));
			// The Property row is written directly with MySqlConnector between version 1 and
			// version 2. The id is stored as an upper-case string, and the test expects the
			// version 2 history to show the property.
			using (MySqlConnection c = new MySqlConnection(TreeDatabase.ConnectionString))
			{
				c.Open();
				MySqlCommand insert = new MySqlCommand("INSERT INTO Property (ObjectType, IDObject, Name, Value) VALUES (@t, @i, 'Owner', 'Finance')", c);
				insert.Parameters.AddWithValue("@t", model.ObjectType());
				insert.Parameters.AddWithValue("@i", model.Identification().ToString().ToUpper());
				insert.ExecuteNonQuery();
			}
			model.Checkout(true);
			model.Description = "second version";
			Assert.That(model.Checkin(true), Is.True);

			// The property is looked up by name twice, once through the indexer and once through
			// Contains.
			PropertiesHistory properties = model.History.GetHistoryByVersion(2).Properties;
			Assert.That(properties["Owner"].Value, Is.EqualTo("Finance"));
			Assert.That(properties.Contains("Owner"), Is.True);
		}

		[Test]
		public void ALazyColumnIsKeptBySavesThatNeverReadItAndIsReadBack()
		{
			Project project = NewProject(TreeDatabase.Open(), "Lazy " + Guid.NewGuid());
			Model model = NewModel(project);
			ModelCube cube = model.ModelCubes.Add();
			cube.Name = "Sales";
			cube.Checkin(true);
			ModelSubcube subcube = cube.ModelSubcubes.Add();
			subcube.Name = "Actuals";
			subcube.Definition = "<subcube/>";
			subcube.Checkin(true);

			// Another session renames the subcube without reading its definition.
			ModelSubcube renamed = TreeDatabase.Open().Projects[project.Identification()].Models[model.Identification()].ModelCubes[cube.Identification()].ModelSubcubes[subcube.Identification()];
			// renamed never reads Definition before its checkin. The read below checks that this
			// save still leaves the stored definition in place.
			renamed.Checkout(true);
			renamed.Name = "Actuals 2";
			Assert.That(renamed.Checkin(true), Is.True);

			// A third Root reads both columns back. The rename is visible and the definition is
			// unchanged.
			ModelSubcube read = TreeDatabase.Open().Projects[project.Identification()].Models[model.Identification()].ModelCubes[cube.Identification()].ModelSubcubes[subcube.Identification()];
			Assert.That(read.Name, Is.EqualTo("Actuals 2"));
			Assert.That(read.Definition, Is.EqualTo("<subcube/>"));
		}

		[Test]
		public void AConfirmedObjectCanOnlyBeChangedWhenCheckedOut()
		{
			Root root = TreeDatabase.Open();
			Project project = NewProject(root, "Locked " + Guid.NewGuid());
			// After checkin the project is no longer checked out, so setters and Update(true)
			// throw. Update(false) reports the same refusal by returning false.
			Assert.Throws<MemberIsNotCheckedOutException>(() => project.Description = "x");
			Assert.Throws<MemberIsNotCheckedOutException>(() => project.Update(true));
			Assert.That(project.Update(false), Is.False);
		}

		[Test]
		public void TheTypeOfASharedStringIsOnlyChangedWhenCheckedOut()
		{
			Project project = NewProject(TreeDatabase.Open(), "Types " + Guid.NewGuid());
			ProjectSharedString text = project.ProjectSharedStrings.Add(Guid.Empty);
			text.Name = "Title";
			text.ProjectSharedStringTypeEnum = EProjectSharedStringType.Reportname;
			text.Checkin(true);

			// The rejected set must leave the enum value as it was and must not mark the object
			// changed.
			Assert.Throws<MemberIsNotCheckedOutException>(() => text.ProjectSharedStringTypeEnum = EProjectSharedStringType.Foldername);
			Assert.That(text.ProjectSharedStringTypeEnum, Is.EqualTo(EProjectSharedStringType.Reportname));
			Assert.That(text.IsChanged, Is.False);
		}

		[Test]
		public void MissingMembersGiveNullOrThrowAsTheRootSays()
		{
			Root root = TreeDatabase.Open();
			// By default a missing name yields null. Setting IndexerThrowsException makes a
			// missing Guid throw instead.
			Assert.That(root.Projects["no such project"], Is.Null);
			root.IndexerThrowsException = true;
			Assert.Throws<MemberDoesNotExistOrIsNotAccessibleException>(() => { Project p = root.Projects[Guid.NewGuid()]; });
		}

		[Test]
		public void DeletedMemberIsRestoredFromTheTrashcan()
		{
			Root root = TreeDatabase.Open();
			Project project = NewProject(root, "Trash " + Guid.NewGuid());
			ProjectLanguage language = project.ProjectLanguages.Add();
			language.Name = "German";
			language.Culture = "de-DE";
			language.Checkin(true);

			Root second = TreeDatabase.Open();
			ProjectLanguages languages = second.Projects[project.Identification()].ProjectLanguages;
			ProjectLanguage toDelete = languages["German"];
			toDelete.Checkout(true);
			// Delete on its own only marks the member. The collection's Update(true) stores the
			// deletion, after which Count is 0 in this session too.
			toDelete.Delete();
			Assert.That(languages.Update(true), Is.True);
			Assert.That(languages.Count, Is.EqualTo(0));

			// A new session finds the deleted member only in the trashcan.
			Root third = TreeDatabase.Open();
			ProjectLanguages again = third.Projects[project.Identification()].ProjectLanguages;
			Assert.That(again.Count, Is.EqualTo(0));
			// RummageTrashcan returns a collection of the deleted members, and that collection is
			// read-only, so Add throws.
			ProjectLanguages trash = again.RummageTrashcan();
			Assert.That(trash, Is.Not.Null);
			Assert.That(trash.Count, Is.EqualTo(1));
			Assert.Throws<CollectionIsReadOnlyException>(() => trash.Add());
			foreach (ProjectLanguage deleted in trash)
			{
				// Undelete followed by Checkin brings the member back, and it shows up again in
				// the live collection of the same session.
				Assert.That(deleted.Undelete(), Is.True);
				Assert.That(deleted.Checkin(true), Is.True);
			}
			Assert.That(again.ContainsName("German"), Is.True);

			Root fourth = TreeDatabase.Open();
			ProjectLanguages restored = fourth.Projects[project.Identification()].ProjectLanguages;
			Assert.That(restored.Count, Is.EqualTo(1));
			Assert.That(restored["German"].Culture, Is.EqualTo("de-DE"));
			// Once the only deleted member is restored, RummageTrashcan returns null rather than
			// an empty collection.
			Assert.That(restored.RummageTrashcan(), Is.Null);
		}

		[Test]
		public void CheckinOfADeletedMemberRemovesItAndKeepsItsHistory()
		{
			Root root = TreeDatabase.Open();
			Project project = NewProject(root, "Gone " + Guid.NewGuid());
			ProjectLanguage language = project.ProjectLanguages.Add();
			language.Name = "French";
			language.Culture = "fr-FR";
			language.Checkin(true);
			language.Checkout(true);
			language.Delete();
			// Checking in the deleted member itself, instead of calling Update on the collection,
			// removes it without a trashcan entry. Its history still holds both versions.
			Assert.That(language.Checkin(true), Is.True);

			Root other = TreeDatabase.Open();
			ProjectLanguages languages = other.Projects[project.Identification()].ProjectLanguages;
			Assert.That(languages.Count, Is.EqualTo(0));
			Assert.That(languages.RummageTrashcan(), Is.Null);
			Assert.That(language.History.Count, Is.EqualTo(2));
		}

		[Test]
		public void HistoriesOfASharedStringAndAVariableValueAreFoundByVersionAndPosition()
		{
			Project project = NewProject(TreeDatabase.Open(), "Histories " + Guid.NewGuid());
			ProjectSharedString text = project.ProjectSharedStrings.Add(Guid.Empty);
			text.Name = "Title";
			text.Checkin(true);
			text.Checkout(true);
			text.Description = "second version";
			text.Checkin(true);

			ProjectSharedStringHistories history = TreeDatabase.Open().Projects[project.Identification()].ProjectSharedStrings["Title"].History;
			Assert.That(history.GetHistoryByVersion(2).Description, Is.EqualTo("second version"));
			// History is reachable both by GetHistoryByVersion and by the integer indexer.
			Assert.That(history[1], Is.Not.Null);

			ProjectVariable variable = project.ProjectVariables.Add();
			variable.Name = "Year";
			variable.Checkin(true);
			ProjectVariableValue value = variable.ProjectVariableValues.Add();
			value.Content = "2024";
			value.Checkin(true);
			value.Checkout(true);
			value.Content = "2025";
			value.Checkin(true);

			ProjectVariableValueHistories valueHistory = value.History;
			Assert.That(valueHistory.GetHistoryByVersion(2).Content, Is.EqualTo("2025"));
			Assert.That(valueHistory[1], Is.Not.Null);

			Permission permission = TreeDatabase.Open().Permissions.Add();
			permission.Name = "Open " + Guid.NewGuid();
			permission.Checkin(true);
			VisualFrameworkRolePermission rolePermission = permission.VisualFrameworkRolePermissions.Add();
			Assert.That(rolePermission.Checkin(true), Is.True);
			// Checkin succeeds even with no field set, and it records version 1 in the history.
			Assert.That(rolePermission.History.Contains(1), Is.True);
		}
	}
}
