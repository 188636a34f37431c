/*
 * Kinds of authorization object, each tagged with a fixed identification string. Unknown is zero
 * and the default.
 */
namespace AlnoLix.Tree
{
	public enum EAuthorizationObjectType
	{
		[EnumMetaIdentification("08E39D29-09CC-4638-9E14-E50B066A5399")]
		Unknown ,
		[EnumMetaIdentification("CBDF3849-24F6-4162-A1CF-40820E174BFA")]
		ManualUser ,
		[EnumMetaIdentification("57E2F1AA-9E96-46B4-9E11-C437711F1A98")]
		ManualGroup ,
		[EnumMetaIdentification("C0248421-1639-405E-A576-314B151BABFD")]
		CustomUser ,
		[EnumMetaIdentification("7DDFB027-6931-4CDF-BF87-AE5602C65B57")]
		CustomGroup ,
		// The same kinds under the names the reporting security model uses.
		[EnumMetaIdentification("CBDF3849-24F6-4162-A1CF-40820E174BFA")]
		User = ManualUser ,
		/// <summary>
		/// Each alias equals its manual or custom counterpart in value and repeats its
		/// identification string, so a switch cannot list both names of one pair as separate cases.
		/// </summary>
		[EnumMetaIdentification("57E2F1AA-9E96-46B4-9E11-C437711F1A98")]
		Group = ManualGroup ,
		[EnumMetaIdentification("C0248421-1639-405E-A576-314B151BABFD")]
		UserEx = CustomUser ,
		[EnumMetaIdentification("7DDFB027-6931-4CDF-BF87-AE5602C65B57")]
		GroupEx = CustomGroup ,
	}
}
