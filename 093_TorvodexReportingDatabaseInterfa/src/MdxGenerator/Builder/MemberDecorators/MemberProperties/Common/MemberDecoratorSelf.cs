/*
 * Pass-through decorator: its MDX and string output are exactly those of the wrapped member, and
 * Clone returns a new instance of the same kind.
 */
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.MemberDecorators.MemberProperties.Common
{
	/// <summary>
	/// Producent odpowiedni zwraca element
	/// </summary>
	internal class MemberDecoratorSelf : MemberDecorator
	{
		public override IMemberDecorator Clone()
		{
			return new MemberDecoratorSelf();
		}

		public override void GenerateMDX(MdxCommand command)
		{
			_member.GenerateMDX(command);
		}

		public override string GetAsString()
		{
			return _member.GetAsString();
		}
	}
}
