/*
 * Account property kinds, each tagged with a fixed identification string. Unknown is first, so it
 * is the enum's default value zero.
 */
namespace AlnoLix.Tree
{
	public enum EApplicationAccountProperty
	{
		[EnumMetaIdentification("39EBD2D7-422F-4E57-9A4B-327AEB5382C9")]
		Unknown ,
		[EnumMetaIdentification("C0961130-9DA8-4139-BE87-36723FB558E7")]
		Assets ,
		[EnumMetaIdentification("3C708D10-694B-4DEA-B10D-3952F154CBF9")]
		Liabilities ,
		[EnumMetaIdentification("B976DF53-0A3A-4578-A927-192BA3E29693")]
		Expenses ,
		[EnumMetaIdentification("4E6E8D1D-18EB-48B2-952D-0C366D471945")]
		Revenue ,
	}
}
