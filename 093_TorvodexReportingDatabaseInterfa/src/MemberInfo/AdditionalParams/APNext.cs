/*
 * Data-free additional parameter whose kind marks a next-member request.
 */
namespace Torvodex.Reporting.DatabaseInterfaces.MemberInfo.AdditionalParams
{
	public class APNext : MemberAdditionalParam
	{
		public override AdditionalPramType Type
		{
			get { return AdditionalPramType.NextMemebr; }
		}
	}
}
