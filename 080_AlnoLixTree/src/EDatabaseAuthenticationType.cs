/*
 * Ways of authenticating to a database, each tagged with a fixed identification string. Unknown is
 * value zero, so an uninitialized field reads as Unknown rather than Basic.
 */
namespace AlnoLix.Tree
{
	public enum EDatabaseAuthenticationType
	{
		[EnumMetaIdentification("859B38B8-3A68-4D7A-A8D8-DB662167544A")]
		Unknown ,
		[EnumMetaIdentification("86B7C52C-2304-4097-B681-A20781261CEE")]
		Basic ,
		[EnumMetaIdentification("5EF5C47E-0021-45EF-8FFC-553D4219429F")]
		Existingconnection ,
		[EnumMetaIdentification("F3308EB4-9385-421D-9550-5383BA8246BE")]
		Windows ,
		[EnumMetaIdentification("21455B7D-751F-415A-BED3-5EEC65002D1D")]
		Kerberos ,
		[EnumMetaIdentification("2286A721-3E92-4824-A32A-0510EBE4EC97")]
		HTTP ,
		[EnumMetaIdentification("86A5F0D4-68DA-4DD4-97E6-CA5038985E50")]
		DorverenSSO ,
	}
}
