/*
 * Wraps a non-generic ArrayList that derived collections reach through the internal field
 * m_refArrayList, and exposes enumeration, Clear and Count over it. The nested enumerator keeps a
 * reference to the wrapper and reads the live list by index on every call. It starts before the
 * first item and walks positions 0 through Count - 1.
 */
using System;
using System.Collections.Generic;
using System.Collections;

namespace AlnoLix.Tools
{
	/// <summary>
	/// A collection wrapper backing on DotNet System.Collections.ArrayList
	/// </summary>
	[Serializable]
	public class ArrayListCollectionBase: IEnumerable
	{
		internal ArrayList m_refArrayList;

		#region Constructors
		public ArrayListCollectionBase()
		{
			m_refArrayList = new ArrayList();
		}
		#endregion

		#region IEnumerable Members

		public IEnumerator GetEnumerator()
		{
			return new ColBaseEnumerator(this);
		}

		private class ColBaseEnumerator: IEnumerator
		{
			protected ArrayListCollectionBase m_refColBase;
			protected int m_intIndex = -1;

			public ColBaseEnumerator(ArrayListCollectionBase refColBase)
			{
				m_refColBase = refColBase;
			}

			#region IEnumerator Members

			public void Reset()
			{
				m_intIndex = -1;
			}

			public object Current
			{
				get
				{
				return m_refColBase.m_refArrayList[m_intIndex];
				}
			}

			/// <summary>
			/// Advances only while a next position exists: with 3 items the index goes 0, 1, 2, and
			/// the fourth call returns false with the index left at 2.
			/// </summary>
			public bool MoveNext()
			{
				if (m_intIndex < m_refColBase.m_refArrayList.Count- 1) {
					m_intIndex ++;
					return true;
				}
				return false;
			}

			#endregion
		}
		#endregion

		#region Public Method

		public void Clear()
		{
			this.m_refArrayList.Clear();
		}
		#endregion

		#region Public Properties
		public int Count
		{
			get
			{
				return this.m_refArrayList.Count;
			}
		}
		#endregion
	}
}
