/*
 * Seeds a project with three default database provider types that all belong to one fixed database
 * provider. Initialize looks that provider up once, then calls GetOrCreateDatabaseProviderType for
 * each type name. That method reuses a type already present or adds, fills and checks in a new
 * one, so a repeated run adds nothing.
 */
using System;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Creates the default database provider types of a project
	/// </summary>
	internal class ProjectInit
	{
		private Project _project;
		private bool _throwException;

		public ProjectInit(Project project, bool throwException)
		{
			_project = project;
			_throwException = throwException;
		}

		public bool Initialize()
		{
			// An absent or invalid project returns false before any lookup or change is made.
			if (_project == null || !_project.IsValid)
				return false;

			DatabaseProvider provider = _project.Root().DatabaseProviders[new Guid("24124297-F06B-48E8-9BB5-E75CF894C77D")];
			GetOrCreateDatabaseProviderType(provider, "SQLServer", "SQL Server", "Microsoft SQL Server");
			GetOrCreateDatabaseProviderType(provider, "Oracle", "Oracle", "Oracle Database Server");
			GetOrCreateDatabaseProviderType(provider, "DB2", "IBM DB2", "IBM DB2 Universal Database");
			return true;
		}

		private DatabaseProviderType GetOrCreateDatabaseProviderType(DatabaseProvider provider, string name, string caption, string description)
		{
			DatabaseProviderType providerType = null;
			// Matching is by Name only, and an existing type keeps its caption, description and
			// provider unchanged.
			if (_project.DatabaseProviderTypes.ContainsName(name))
			{
				providerType = _project.DatabaseProviderTypes[name];
			}
			else
			{
				providerType = _project.DatabaseProviderTypes.Add();
				providerType.DatabaseProvider = provider;
				providerType.Name = name;
				providerType.Caption = caption;
				providerType.Description = description;
				providerType.Checkin(_throwException);
			}
			return providerType;
		}
	}
}
