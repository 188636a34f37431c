/*
 * An MDX tuple that writes its members between parentheses, for example "(m1, m2)".
 */
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Tuple
{
	/// <summary>An MDX tuple: (m1, m2, ...), one member per hierarchy.</summary>
	internal class Tuple : ISet
	{
		private readonly IMembers _members;

		public Tuple(IMembers members)
		{
			_members = members;
		}

		public void GenerateMDX(MdxCommand command)
		{
			command.Append("(");
			// The members are written with no null check, so a tuple needs a members list.
			_members.GenerateMDX(command);
			command.Append(")");
		}
	}
}
