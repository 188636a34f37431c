/*
 * Booking kinds, each member tagged with a fixed identification string through
 * EnumMetaIdentification. Unknown is value zero and therefore the default of an unset field.
 */
namespace AlnoLix.Tree
{
	public enum EApplicationBookingType
	{
		[EnumMetaIdentification("4CE20E46-3B6D-4537-BB7F-9D5031481C7C")]
		Unknown ,
		[EnumMetaIdentification("5527A20B-5E02-4994-A2ED-16FFBFE96E9B")]
		Company ,
		[EnumMetaIdentification("CBBB0E66-95E4-42D6-B332-1F06758C30EC")]
		Group ,
		[EnumMetaIdentification("B15F3FD2-6CDB-43AE-84F9-46BB8597B069")]
		Segment ,
		[EnumMetaIdentification("A5944812-396D-4825-A696-3549A957CB93")]
		Template ,
		[EnumMetaIdentification("56FA023B-1B85-4343-BBC5-B561F8BA04A0")]
		CompanySegment ,
		[EnumMetaIdentification("D610F149-CD1F-4DB4-B707-D85BDC5868FF")]
		GroupSegment ,
		/// <summary>
		/// Values are implicit, so a member inserted before CarryForward would shift the numbers of
		/// it and every later member, while the identification strings stay with the names.
		/// </summary>
		[EnumMetaIdentification("80B70B1E-A4A8-4598-BED6-57831E672A38")]
		CarryForward ,
		[EnumMetaIdentification("F0E95683-7A15-456B-A01F-B8CA2D3163A0")]
		TemplateGroup ,
		[EnumMetaIdentification("9F5E9098-81C8-442F-89DB-67F5B98775D6")]
		TemplateCompany ,
		[EnumMetaIdentification("A15C23E6-2B27-4CCC-A0A7-1F1686F427EC")]
		RecurringCompany ,
		[EnumMetaIdentification("184FF46A-9589-41B1-87FD-838EE050F11C")]
		RecurringGroup ,
	}
}
