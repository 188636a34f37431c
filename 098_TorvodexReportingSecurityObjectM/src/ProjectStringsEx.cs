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
