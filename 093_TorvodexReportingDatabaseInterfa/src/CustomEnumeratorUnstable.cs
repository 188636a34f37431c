using System;
using System.Collections;
using System.Collections.Generic;

namespace Torvodex.Reporting.DatabaseInterfaces
{
	/// <summary>
	/// Enumerates a list through a converter, without a copy: changing the list while enumerating
	/// gives undefined results ("unstable").
	/// </summary>
	public class CustomEnumeratorUnstable< TSource, TResult > : IEnumerator< TResult >
	{
		private readonly IList< TSource > _items;
		private readonly Func< TSource, TResult > _converter;
		private int _index = -1;

		public CustomEnumeratorUnstable( IList< TSource > items, Func< TSource, TResult > converter )
		{
			_items = items;
			_converter = converter;
		}

		public TResult Current
		{
			get { return _converter( _items[ _index ] ); }
		}

		object IEnumerator.Current
		{
			get { return Current; }
		}

		public bool MoveNext()
		{
			return ++_index < _items.Count;
		}

		public void Reset()
		{
			_index = -1;
		}

		public void Dispose()
		{
		}
	}
}
