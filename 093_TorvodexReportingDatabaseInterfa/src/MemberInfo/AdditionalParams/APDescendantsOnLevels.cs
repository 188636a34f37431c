/*
 * Additional parameter requesting descendants on the given levels of a named hierarchy; level
 * numbers are kept as given, with no range check.
 */
using System.Collections.Generic;

namespace Torvodex.Reporting.DatabaseInterfaces.MemberInfo.AdditionalParams
{
	public class APDescendantsOnLevels : MemberAdditionalParam
	{
		public override AdditionalPramType Type
		{
			get { return AdditionalPramType.DescendantsOnLevels; }
		}

		public string HierarchyUniqeName
		{
			get { return _hierarchyUniqeName; }
		}

		public IList<int> Levels
		{
			get { return _levels; }
		}

		public APDescendantsOnLevels(IList<int> levels, string hierarchyUniqeName)
		{
			// The caller's list is stored by reference, so later changes to it show through
			// Levels.
			this._levels = levels;
			this._hierarchyUniqeName = hierarchyUniqeName;
		}

		public APDescendantsOnLevels(int level, string hierarchyUniqeName)
		{
			// The single-level form builds its own one-entry list.
			_levels = new List<int>();
			Levels.Add(level);

			this._hierarchyUniqeName = hierarchyUniqeName;
		}

		private readonly string _hierarchyUniqeName;
		private readonly IList<int> _levels;
	}
}
