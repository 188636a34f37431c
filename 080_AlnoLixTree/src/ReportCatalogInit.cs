/*
 * Fills a report catalog with its default objects where they are missing. For the first handled
 * catalog type this means a default project language, project variables, a string hierarchy,
 * catalog-wide settings that point at those variables, and root and book folders; for the second
 * type it means only the language and root folders. Each CreateOrGet helper first looks for a
 * matching object and adds and checks in a new one only when none is found, so running again does
 * not duplicate them. The helpers read the catalog, the throw flag and the default language from
 * fields that Initialize assigns, so they only work when called from inside it, after those fields
 * are set.
 */
using System;
using System.Globalization;
using System.Threading;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Creates the default content of a report catalog: language, variables, settings and root folders.
	/// </summary>
	public class ReportCatalogInit
	{
		/// <summary>
		/// Names of the project variables created for a catalog; the leading underscore is part of
		/// the stored name that ContainsName matches.
		/// </summary>
		private const string CURRENT_LANGUAGE = "_CurrentLanguage";
		private const string CURRENT_USER = "_CurrentUser";
		private const string CURRENT_GROUP = "_CurrentGroup";
		private const string CURRENT_ROLE = "_CurrentRole";
		private const string SYSTEM_USER = "_SystemUser";
		private const string STRING_HIERARCHY = "Olap Meta Data";
		private const string STRING_HIERARCHY_DESCRIPTION = "Contains the Olap meta data";

		/// <summary>
		/// Ids of entries in Root().Settings. CreateOrGetGlobalSetting uses each one both to find
		/// an existing catalog-wide setting and to pick the setting definition for a new one.
		/// </summary>
		private readonly Guid ID_SETTING_REPORTING_LANGUAGEVARIABLE = new Guid("A68ED567-5B59-4B32-95CE-39ECE42DD0E9");
		private readonly Guid ID_SETTING_REPORTING_DEFAULTUSERNAME = new Guid("D379F3D0-4BEB-43CA-A146-F9052E6B9B19");
		private readonly Guid ID_SETTING_REPORTING_USERVARIABLE = new Guid("F6F2CE5C-8C42-4ECB-A5D1-C91496C96FA3");
		private readonly Guid ID_SETTING_REPORTING_GROUPVARIABLE = new Guid("18F2CC96-D3F9-4853-BC6B-7F84B6F16209");
		private readonly Guid ID_SETTING_REPORTING_ROLEVARIABLE = new Guid("02B59268-94EB-4815-BC82-C63D98A0E93E");
		private readonly Guid ID_SETTING_REPORTING_SYSTEMUSERVARIABLE = new Guid("141225A3-538F-4F50-89CE-7A0BD2EA6C03");

		private Reporting m_Reporting;
		/// <summary>
		/// Passed to every Checkin call made during Initialize.
		/// </summary>
		private bool m_thowException;
		/// <summary>
		/// Assigned before any folder or shared string is created, because those objects take it as
		/// their language.
		/// </summary>
		private ProjectLanguage m_langDefault;
		private ProjectVariable m_varCurrentLanguage;
		private ProjectVariable m_varCurrentUser;
		private ProjectVariable m_varCurrentGroup;
		private ProjectVariable m_varCurrentRole;
		private ProjectVariable m_varSystemUser;

		/// <summary>
		/// Creates the missing default objects of the given report catalog
		/// </summary>
		public bool Initialize(Reporting reportCatalog, bool throwException)
		{
			// ApplicationStudio and OfficePlus catalogs report true once seeded; other types
			// return false.
			bool initialized = false;
			m_Reporting = reportCatalog;
			m_thowException = throwException;

			// A null or invalid catalog, or a catalog of any other type, is left untouched and the
			// method returns false.
			if (m_Reporting != null && m_Reporting.IsValid)
			{
				if (m_Reporting.TypeEnum == EReportingType.ApplicationStudio)
				{
					Project project = m_Reporting.Project;
					// The steps here depend on their order. The language comes first because its
					// Value becomes the language variable's global content, and the folders and
					// shared strings use it. The variables come before the settings because each
					// setting stores a variable ID.
					m_langDefault = CreateOrGetDefaultLanguage(project, Thread.CurrentThread.CurrentUICulture);

					// The persistency values are passed through as given; only the language
					// variable gets 1.
					m_varCurrentLanguage = CreateOrGetVariable(project, CURRENT_LANGUAGE, 1);
					// A value is added only when the variable has no role-less value yet, so an
					// existing global value is kept.
					CreateOrGetVariableGlobalValue(m_varCurrentLanguage, m_langDefault.Value);
					m_varCurrentUser = CreateOrGetVariable(project, CURRENT_USER, 0);
					m_varCurrentGroup = CreateOrGetVariable(project, CURRENT_GROUP, 0);
					m_varCurrentRole = CreateOrGetVariable(project, CURRENT_ROLE, 0);
					m_varSystemUser = CreateOrGetVariable(project, SYSTEM_USER, 0);

					CreateOrGetStringHierarchy(project, STRING_HIERARCHY, STRING_HIERARCHY_DESCRIPTION);

					// Variable IDs are stored as their default GUID string form converted to upper
					// case.
					CreateOrGetGlobalSetting(ID_SETTING_REPORTING_LANGUAGEVARIABLE, m_varCurrentLanguage.ID.ToString().ToUpper());
					// The default user name is the name of the root's current user at the time of
					// seeding.
					CreateOrGetGlobalSetting(ID_SETTING_REPORTING_DEFAULTUSERNAME, project.Root().User().Name);
					CreateOrGetGlobalSetting(ID_SETTING_REPORTING_USERVARIABLE, m_varCurrentUser.ID.ToString().ToUpper());
					CreateOrGetGlobalSetting(ID_SETTING_REPORTING_GROUPVARIABLE, m_varCurrentGroup.ID.ToString().ToUpper());
					CreateOrGetGlobalSetting(ID_SETTING_REPORTING_ROLEVARIABLE, m_varCurrentRole.ID.ToString().ToUpper());
					CreateOrGetGlobalSetting(ID_SETTING_REPORTING_SYSTEMUSERVARIABLE, m_varSystemUser.ID.ToString().ToUpper());

					// Folders are matched by type, not by UniqueName, so an existing standard
					// folder with any name is reused in place of Reports.
					CreateOrGetRootFolder(new ObjectDescriptor<EReportingFolderType> { UniqueName = "Reports", Name = "Reports", Description = "Reports folder", Type = EReportingFolderType.StandardFolder });
					CreateOrGetRootFolder(new ObjectDescriptor<EReportingFolderType> { UniqueName = "Styles", Name = "Style Sheets", Description = "Style Sheets folder", Type = EReportingFolderType.StyleReportFolder });
					CreateOrGetRootFolder(new ObjectDescriptor<EReportingFolderType> { UniqueName = "Templates", Name = "Report Templates", Description = "Report Templates folder", Type = EReportingFolderType.TemplateFolder });

					CreateOrGetBookFolder(new ObjectDescriptor<EReportingBookFolderType> { UniqueName = "ReportBooks", Name = "Report Books", Description = "Report Books folder", Type = EReportingBookFolderType.Standard });
					CreateOrGetBookFolder(new ObjectDescriptor<EReportingBookFolderType> { UniqueName = "InternalBooks", Name = "Internal Books", Description = "Internal Books folder", Type = EReportingBookFolderType.ScheduleBound });

					initialized = true;
				}
				else if (m_Reporting.TypeEnum == EReportingType.OfficePlus)
				{
					Project project = m_Reporting.Project;
					// Same language step as the other branch; this branch creates no variables,
					// settings, hierarchy or book folders.
					m_langDefault = CreateOrGetDefaultLanguage(project, Thread.CurrentThread.CurrentUICulture);

					CreateOrGetRootFolder(new ObjectDescriptor<EReportingFolderType> { UniqueName = "GlobalReports", Name = "Global Reports", Description = "Global reports folder", Type = EReportingFolderType.StandardFolder });
					CreateOrGetRootFolder(new ObjectDescriptor<EReportingFolderType> { UniqueName = "LocalReports", Name = "Local Reports", Description = "Local reports folder", Type = EReportingFolderType.PlainLocalFolder });
					CreateOrGetRootFolder(new ObjectDescriptor<EReportingFolderType> { UniqueName = "Templates", Name = "Templates", Description = "Templates folder", Type = EReportingFolderType.TemplateFolder });

					initialized = true;
				}
			}
			return initialized;
		}

		/// <summary>
		/// Reuses a variable the project already holds under exactly this name; otherwise it
		/// creates, names and checks one in with the given persistency. An existing variable's
		/// persistency is not changed.
		/// </summary>
		private ProjectVariable CreateOrGetVariable(Project prj, string name, int persistency)
		{
			ProjectVariable variable = null;
			if (!prj.ProjectVariables.ContainsName(name))
			{
				variable = prj.ProjectVariables.Add();
				variable.Name = name;
				variable.Persistency = persistency;
				variable.Checkin(m_thowException);
			}
			else
			{
				variable = prj.ProjectVariables[name];
			}
			return variable;
		}

		/// <summary>
		/// The global value is the one whose IDRole is null. When the query returns any, the first
		/// is used and its content is not changed; a new one gets the given content. A null
		/// variable yields null without a query.
		/// </summary>
		private ProjectVariableRoleValue CreateOrGetVariableGlobalValue(ProjectVariable variable, string content)
		{
			ProjectVariableRoleValue roleValue = null;
			if (variable != null)
			{
				SelectionFilters filters = new SelectionFilters();
				filters.Add(new SelectionFilter("IDProjectVariable", CompareLogic.Equal, variable.ID));
				filters.Add(new SelectionFilter("IDRole", CompareLogic.Equal, null));

				ProjectVariableRoleValues roleValues = variable.SelectProjectVariableRoleValues(filters);
				if (roleValues.Count > 0)
				{
					roleValue = roleValues[0];
				}
				else
				{
					roleValue = variable.ProjectVariableRoleValues.Add();
					roleValue.Content = content;
					roleValue.Checkin(m_thowException);
				}
			}
			return roleValue;
		}

		/// <summary>
		/// Moves from a specific culture to its neutral parent, so de-DE becomes de, while a
		/// neutral culture such as de, whose parent is the invariant culture, stays as it is. A
		/// project language matches if its Name equals the culture's English name or its Culture
		/// equals the culture name; either match alone is enough.
		/// </summary>
		private ProjectLanguage CreateOrGetDefaultLanguage(Project prj, CultureInfo culture)
		{
			CultureInfo languageCulture = culture;
			if (languageCulture.Parent != CultureInfo.InvariantCulture)
			{
				languageCulture = culture.Parent;
			}

			ProjectLanguage language = null;
			prj.ProjectLanguages.Refresh();
			bool found = false;
			// The language collection is refreshed first, then walked through its positional
			// indexer until the first match.
			for (int index = 0; index < prj.ProjectLanguages.Count; index++)
			{
				ProjectLanguage existing = prj.ProjectLanguages[index];
				if (existing.Name == languageCulture.EnglishName || existing.Culture == languageCulture.Name)
				{
					language = existing;
					found = true;
					break;
				}
			}

			if (!found)
			{
				// A new language takes the English name as Name, the native name as Description, a
				// culture name such as "de" as Culture and the display name as Value.
				language = prj.ProjectLanguages.Add();
				language.Name = languageCulture.EnglishName;
				language.Description = languageCulture.NativeName;
				language.Culture = languageCulture.Name;
				language.Value = languageCulture.DisplayName;
				language.Checkin(m_thowException);
			}
			return language;
		}

		/// <summary>
		/// Same lookup by name as for variables; an existing hierarchy keeps its description.
		/// </summary>
		private ProjectStringHierarchy CreateOrGetStringHierarchy(Project prj, string name, string description)
		{
			ProjectStringHierarchy hierarchy = null;
			if (!prj.ProjectStringHierarchys.ContainsName(name))
			{
				hierarchy = prj.ProjectStringHierarchys.Add();
				hierarchy.Name = name;
				hierarchy.Description = description;
				hierarchy.Checkin(m_thowException);
			}
			else
			{
				hierarchy = prj.ProjectStringHierarchys[name];
			}
			return hierarchy;
		}

		/// <summary>
		/// A catalog-wide setting is one whose AuthorizationObjectID is empty, so entries with the
		/// same SettingID for a specific authorization object are skipped. When a match is found,
		/// its value is not replaced by the value argument.
		/// </summary>
		private ReportingUserSetting CreateOrGetGlobalSetting(Guid idSetting, string value)
		{
			ReportingUserSetting setting = null;
			m_Reporting.ReportingUserSettings.Refresh();
			for (int index = 0; index < m_Reporting.ReportingUserSettings.Count; index++)
			{
				ReportingUserSetting existing = m_Reporting.ReportingUserSettings[index];
				if (existing.SettingID == idSetting && existing.AuthorizationObjectID == Guid.Empty)
				{
					setting = existing;
					break;
				}
			}

			if (setting == null)
			{
				setting = m_Reporting.ReportingUserSettings.Add();
				// The definition comes from the root's Settings by id, and a null
				// AuthorizationObject makes the new entry the catalog-wide one.
				setting.Setting = m_Reporting.Root().Settings[idSetting];
				setting.AuthorizationObject = null;
				setting.Value = value;
				setting.Checkin(m_thowException);
			}
			return setting;
		}

		/// <summary>
		/// Returns the first root folder whose type equals the descriptor's type; a new folder is
		/// added with the id that ExtenderEReportingFolderType gives for that type.
		/// </summary>
		private ReportingFolder CreateOrGetRootFolder(ObjectDescriptor<EReportingFolderType> descriptor)
		{
			ReportingFolder folder = null;
			foreach (ReportingFolder existing in m_Reporting.ReportingFolders)
			{
				if (existing.ReportingFolderTypeEnum == descriptor.Type)
				{
					folder = existing;
					break;
				}
			}

			if (folder == null)
			{
				folder = m_Reporting.ReportingFolders.Add(ExtenderEReportingFolderType.Id(descriptor.Type));
				// Name holds the UniqueName, while the readable name and description go into new
				// shared strings in the default language.
				folder.Name = descriptor.UniqueName;
				folder.ProjectLanguage = m_langDefault;
				folder.ProjectNameSharedString = CreateSharedString("FolderName", EProjectSharedStringType.Foldername, descriptor.Name);
				folder.ProjectDescSharedString = CreateSharedString("FolderDescription", EProjectSharedStringType.ObjectDescription, descriptor.Description);
				folder.Description = descriptor.Description;
				folder.IsAdhoc = false;
				folder.IsListDependent = false;
				folder.IsPrivate = false;
				// Only the style sheet folder is flagged as a template; the template folder type
				// itself is not.
				folder.IsTemplate = descriptor.Type == EReportingFolderType.StyleReportFolder;
				folder.Checkin(m_thowException);
			}
			return folder;
		}

		/// <summary>
		/// Book folder counterpart of CreateOrGetRootFolder, matched by book folder type; it sets
		/// no language or flags, only the name, the shared strings and the description.
		/// </summary>
		private ReportingBookFolder CreateOrGetBookFolder(ObjectDescriptor<EReportingBookFolderType> descriptor)
		{
			ReportingBookFolder folder = null;
			foreach (ReportingBookFolder existing in m_Reporting.ReportingBookFolders)
			{
				if (existing.ReportingBookFolderTypeEnum == descriptor.Type)
				{
					folder = existing;
					break;
				}
			}

			if (folder == null)
			{
				folder = m_Reporting.ReportingBookFolders.Add(ExtenderEReportingBookFolderType.Id(descriptor.Type));
				folder.Name = descriptor.UniqueName;
				folder.ProjectNameSharedString = CreateSharedString("BookFolderName", EProjectSharedStringType.BookFolderName, descriptor.Name);
				folder.ProjectDescSharedString = CreateSharedString("BookFolderDescription", EProjectSharedStringType.ObjectDescription, descriptor.Description);
				folder.Description = descriptor.Description;
				folder.Checkin(m_thowException);
			}
			return folder;
		}

		/// <summary>
		/// Always adds a new shared string of the given type without looking for an existing one.
		/// The string is checked in before its single value in the default language is added and
		/// checked in separately. It is only called while creating a folder, so each new folder
		/// gets two new shared strings.
		/// </summary>
		private ProjectSharedString CreateSharedString(string name, EProjectSharedStringType type, string text)
		{
			ProjectSharedString sharedString = m_Reporting.Project.ProjectSharedStrings.Add(ExtenderEProjectSharedStringType.Id(type));
			sharedString.Name = name;
			sharedString.CreatorLanguage = m_langDefault;
			sharedString.Checkin(m_thowException);

			ProjectSharedStringValue sharedStringValue = sharedString.ProjectSharedStringValues.Add();
			sharedStringValue.ProjectLanguage = m_langDefault;
			sharedStringValue.Content = text;
			sharedStringValue.Checkin(m_thowException);
			return sharedString;
		}

		/// <summary>
		/// Describes a folder to be created
		/// </summary>
		private class ObjectDescriptor<T> where T : struct
		{
			/// <summary>
			/// The struct constraint lets T be the folder or book folder type enum; UniqueName
			/// becomes the object's Name, and Name becomes its shared display string.
			/// </summary>
			public string UniqueName { get; set; }
			public string Name { get; set; }
			public string Description { get; set; }
			public T Type { get; set; }
		}
	}
}
