using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using Torvodex.Common.ObjectModel;

namespace Torvodex.Reporting.SecurityObjectModel
{
	/// <summary>A language of a project, as the common subsystem answers it.</summary>
	public class ProjectLanguageEx : ProjectLanguage, ILanguage
	{
		protected internal ProjectLanguageEx(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}

		/// <summary>The tree's language behind this one (this object itself).</summary>
		public T Service<T>() where T : class
		{
			return this as T;
		}
	}

	/// <summary>A string of a project's string table, as the common subsystem answers it.</summary>
	public class ProjectSharedStringEx : ProjectSharedString, IString
	{
		protected internal ProjectSharedStringEx(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}

		/// <summary>The text in the project's string culture.</summary>
		public string LocalizedText
		{
			get { return GetStringValue(); }
		}

		/// <summary>Reads the string and its texts again.</summary>
		public bool Refresh()
		{
			ClearValueCache();
			return Refresh(false);
		}
	}
}

namespace Torvodex.Reporting.SecurityObjectModel
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Linq;
	using AlnoLix.ObjectModel;
	using AlnoLix.Tree;
	using Torvodex.Common.ObjectModel;

	/// <summary>The string table of a project, as the common subsystem answers it.</summary>
	public class ProjectStringsEx : IStrings, IRepositoryObjects<IString>
	{
		private readonly Project project;
		private readonly ProjectLanguage language;

		/// <param name="language">The language new strings get their text in (none where null).</param>
		public ProjectStringsEx(Project project, ProjectLanguage language)
		{
			this.project = project;
			this.language = language;
		}

		public int Count
		{
			get { return Members().Count(); }
		}

		/// <summary>The string of that id; null where the project has none.</summary>
		public IString this[Guid id]
		{
			get { return project.ProjectSharedStrings[id] as IString; }
		}

		/// <summary>
		/// Adds a string of the string table (a base string, as the string table makes them) with its
		/// text in the current language, and checks it in.
		/// </summary>
		public IString Add(StringType type, string name, string value)
		{
			ProjectSharedString sharedString = project.ProjectSharedStrings.Add(ExtenderEProjectSharedStringType.Id(EProjectSharedStringType.BaseString));
			sharedString.Name = name;
			sharedString.CreatorLanguage = language;
			sharedString.Checkin(true);
			if (language != null)
			{
				ProjectSharedStringValue text = sharedString.ProjectSharedStringValues.Add();
				text.ProjectLanguage = language;
				text.Content = value;
				text.Checkin(true);
			}
			return sharedString as IString;
		}

		private IEnumerable<IString> Members()
		{
			foreach (ProjectSharedString sharedString in project.ProjectSharedStrings)
				if (!sharedString.IsDeleted && sharedString is IString)
					yield return (IString)sharedString;
		}

		public IEnumerator<IString> GetEnumerator()
		{
			return Members().GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
	}
}
