using System.Collections.Generic;
using Torvodex.Reporting.DatabaseInterfaces.MemberInfo.AdditionalParams;

namespace Torvodex.Reporting.DatabaseInterfaces.MemberInfo
{
	/// <summary>
	/// Zbiór referencji służący do odczytania wartości składowych bazy danych
	/// </summary>
	public class MemberReadingParamsBundle : IEnumerable<string>
	{
		/// <summary>
		/// Tworzy nowy obiekt klasy MemberReadingParamsBundle.
		/// </summary>
		/// <param name="additionalParams">dodatkowe parametry składowych (&lt;&gt;.NextMEMBER, .PrevMEMBER etc.)</param>
		/// <param name="memberGetParams">parametry definiujące czym jest składowa.</param>
		public MemberReadingParamsBundle(MemberAdditionalParam additionalParams, MemberGetParams memberGetParams)
		{
			_additionalParams = additionalParams;
			_memberGetParams = memberGetParams;
			_memberReadingParams = new List<IMemberReadingParams>();
		}

		/// <summary>
		/// Dodatkowe parametry składowych (&lt;&gt;.NEXTMEMBER, .PREVMEMBER etc.)
		/// </summary>
		public MemberAdditionalParam AdditionalParams
		{
			get { return _additionalParams; }
		}

		/// <summary>
		/// Lista referencji dla których należy odczytać składowe.
		/// Metoda nie służy do dodawania członków listy.
		/// Wewnętrzna lista obiektu może być słowana tylko w wyniku działania funkcji dodajacych oraz usuwajacych jej zawartość (clear())
		/// </summary>
		public IList<IMemberReadingParams> MemberReadingParams
		{
			// Hands out a read-only wrapper, so changes are made only through the Add methods.
			get { return _memberReadingParams.AsReadOnly(); }
		}

		/// <summary>
		/// Czy zbiór jest pusty
		/// </summary>
		public bool IsEmpty
		{
			get { return _memberReadingParams.Count == 0; }
		}

		/// <summary>
		/// Czy zbiór zawiera jeden element
		/// </summary>
		public bool IsSingleValueRead
		{
			get { return _memberReadingParams.Count == 1; }
		}

		/// <summary>
		/// Dodaje element do zbioru.
		/// </summary>
		/// <param name="memberReadingParams">Obiekt zawierajacy referencje do pojedynczej składowej.</param>
		public void AddMemberReadingParams(IMemberReadingParams memberReadingParams)
		{
			_memberReadingParams.Add(memberReadingParams);
		}

		/// <summary>
		/// Dodaje elementy do zbioru
		/// </summary>
		/// <param name="memberReadingParams">Lista obiektów zawierajacych referencje do pojedynczych składowych.</param>
		public void AddMemberReadingParams(IList<IMemberReadingParams> memberReadingParams)
		{
			_memberReadingParams.AddRange(memberReadingParams);
		}

		#region IEnumerable<string> Members
		/// <summary>
		/// Umożliwia odczyt unikalnych nazw definiujących listę referencji.
		/// </summary>
		/// <returns>Obiekt iteratora po unikalnych nazwach definiujących pojedyncze składowe.</returns>
		public IEnumerator<string> GetEnumerator()
		{
			System.Func<IMemberReadingParams, string> converter =
				delegate(IMemberReadingParams item)
					{
						return item.MemberUniqeName;
					};

			// The enumerator works on the live list, so adding items while enumerating may change
			// what it yields.
			CustomEnumeratorUnstable<IMemberReadingParams, string> enumerator =
				new CustomEnumeratorUnstable<IMemberReadingParams, string>(_memberReadingParams, converter);

			return enumerator;
		}
		#endregion

		#region IEnumerable Members
		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
		#endregion

		#region Protected Fields
		readonly MemberGetParams _memberGetParams;
		readonly MemberAdditionalParam _additionalParams;
		readonly List<IMemberReadingParams> _memberReadingParams;
		#endregion
	}
}
