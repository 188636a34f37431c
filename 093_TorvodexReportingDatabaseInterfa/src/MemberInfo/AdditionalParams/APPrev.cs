/*
 * Data-free additional parameter whose kind marks a previous-member request.
 */
namespace Torvodex.Reporting.DatabaseInterfaces.MemberInfo.AdditionalParams
{
	public class APPrev : MemberAdditionalParam
	{
		public override AdditionalPramType Type
		{
			get { return AdditionalPramType.PrevMember; }
		}
	}
}
