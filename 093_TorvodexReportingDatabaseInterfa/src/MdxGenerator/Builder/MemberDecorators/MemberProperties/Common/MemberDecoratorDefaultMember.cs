/*
 * Decorator that renders its wrapped member followed by .DefaultMember, in MDX output and string
 * form alike.
 */
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.MemberDecorators.MemberProperties.Common
{
	/// <summary>
	/// Producent odpowiedni zwraca wymiar selektora.
	/// </summary>
	internal class MemberDecoratorDefaultMember : MemberDecorator
	{
		public override IMemberDecorator Clone()
		{
			return new MemberDecoratorDefaultMember();
		}

		public override void GenerateMDX(MdxCommand command)
		{
			_member.GenerateMDX(command);
			command.Append(".DefaultMember");
		}

		public override string GetAsString()
		{
			// For a member [Time].[Year] this yields [Time].[Year].DefaultMember.
			return string.Format("{0}.DefaultMember", _member.GetAsString());
		}
	}
}
