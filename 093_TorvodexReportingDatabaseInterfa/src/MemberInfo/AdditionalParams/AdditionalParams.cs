namespace Torvodex.Reporting.DatabaseInterfaces.MemberInfo.AdditionalParams
{
	/// <summary>
	/// Typ parametru dodatkowego
	/// </summary>
	public enum AdditionalPramType
	{
		/// <summary>
		/// Typ nieznany
		/// </summary>
		Unknown,

		/// <summary>
		/// Wraca sam siebie
		/// </summary>
		SelfMember,

		/// <summary>
		/// Następna składowa na jednym poziomie z daną składową
		/// </summary>
		NextMemebr,

		/// <summary>
		/// Poprzednia składowa na jednym poziomie z daną składową
		/// </summary>
		PrevMember,

		/// <summary>
		/// Descendants on the levels listed, as in APDescendantsOnLevels.
		/// </summary>
		DescendantsOnLevels
	}

	/// <summary>
	/// Klasa bazowa reprezentująca parametry dodatkowe dla składowych
	/// </summary>
	public abstract class MemberAdditionalParam
	{
		/// <summary>
		/// Typ składowej dodatkowej
		/// </summary>
		public abstract AdditionalPramType Type
		{
			get;
		}
	}
}
