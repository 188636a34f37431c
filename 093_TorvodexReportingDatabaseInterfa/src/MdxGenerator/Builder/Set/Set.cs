/*
 * An MDX set that writes its members between braces, and writes "{}" when it has no members.
 */
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Set
{
	/// <summary>An MDX set of members: {m1, m2, ...}.</summary>
	internal class Set : ISet
	{
		/// <summary>
		/// Empty has null members, so it always writes "{}".
		/// </summary>
		public static readonly Set Empty = new Set(null);

		private readonly IMembers _members;

		public Set(IMembers members)
		{
			_members = members;
		}

		public void GenerateMDX(MdxCommand command)
		{
			command.Append("{");
			if (_members != null)
			{
				_members.GenerateMDX(command);
			}
			command.Append("}");
		}
	}
}
