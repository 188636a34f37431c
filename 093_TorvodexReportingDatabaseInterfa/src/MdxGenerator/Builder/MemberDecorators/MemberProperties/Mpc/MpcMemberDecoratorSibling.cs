/*
 * Decorator that moves from a member to another member on the same level, offset by the index
 * given at construction; Clone keeps the index.
 */
using System;


using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.MemberDecorators.MemberProperties.Mpc
{
	/// <summary>
	/// Producent odpowiedni zwraca MDX tylko dla MPC
	/// </summary>
	internal class MpcMemberDecoratorSibling : MemberDecorator
	{
		readonly int _index;

		public MpcMemberDecoratorSibling(int index)
		{
			_index = index;
		}

		public override IMemberDecorator Clone()
		{
			return new MpcMemberDecoratorSibling(_index);
		}

		public override void GenerateMDX(MdxCommand command)
		{
			// Rank-1 points at the member itself: index 0 gives the member, 1 the next one as in
			// the Next decorator, -1 the previous one; for rank 3 and index 2, Item(4) is the
			// fifth member.
			command.Append(String.Format("{0}.Level.Members.Item(Rank({0},{0}.Level.Members)-1+{1})",
				_member.GetAsString(), _index));
		}

		public override string GetAsString()
		{
			return String.Format("{0}.Level.Members.Item(Rank({0},{0}.Level.Members)-1+{1})",
				_member.GetAsString(), _index);
		}
	}
}
