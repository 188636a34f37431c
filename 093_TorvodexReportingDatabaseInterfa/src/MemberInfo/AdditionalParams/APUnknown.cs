/*
 * Data-free additional parameter that reports its kind as SelfMember rather than Unknown.
 */
using System;

namespace Torvodex.Reporting.DatabaseInterfaces.MemberInfo.AdditionalParams
{
	public class APUnknown : MemberAdditionalParam
	{
		public override AdditionalPramType Type
		{
			get { return AdditionalPramType.SelfMember; }
		}
	}
}
