/*
 * Decorator that replaces a member with the next member on the same level, written as an
 * Item-over-Rank expression built from the member's string form.
 */
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.MemberDecorators.MemberProperties.Mpc
{
	/// <summary>
	/// Producent odpowiedni zwraca MDX tylko dla MPC
	/// </summary>
	internal class MpcMemberDecoratorNext : MemberDecorator
	{
		public override IMemberDecorator Clone()
		{
			return new MpcMemberDecoratorNext();
		}

		public override void GenerateMDX(MdxCommand command)
		{
			// MDX Rank is 1-based and Item 0-based, so for a member at rank 3 Item(3) picks the
			// fourth member, the one after it.
			command.Append(string.Format("{0}.Level.Members.Item(Rank({0},{0}.Level.Members))",
				_member.GetAsString()));
		}

		public override string GetAsString()
		{
			return string.Format("{0}.Level.Members.Item(Rank({0},{0}.Level.Members))",
				_member.GetAsString());
		}
	}
}
