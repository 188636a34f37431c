/*
 * Writes one MDX calculated-member definition: the member renders itself through its own
 * GenerateMDX and the expression is emitted verbatim inside single quotes.
 */
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.CalculatedMembers
{
	/// <summary>
	/// Klasa opisujca CalculatedMember
	/// </summary>
	internal class CalculatedMember : ICalculatedMember
	{
		#region Constructors
		public CalculatedMember(IMember member, string value)
		{
			_member = member;
			_value = value;
		}
		#endregion

		#region IResult Members
		public void GenerateMDX(MdxCommand command)
		{
			command.Append("MEMBER ");
			_member.GenerateMDX(command);
			// For member [Measures].[Margin] with value [Measures].[Sales]-[Measures].[Cost] the
			// output is MEMBER [Measures].[Margin] AS '[Measures].[Sales]-[Measures].[Cost]'; the
			// value is not escaped.
			command.Append(" AS '");
			command.Append(_value);
			command.Append("'");
		}
		#endregion

		#region ICalculatedMember Members
		public IMember Member
		{
			get
			{
				return _member;
			}
		}
		#endregion

		#region Private Fields
		readonly IMember _member;
		readonly string _value;
		#endregion
	}
}
