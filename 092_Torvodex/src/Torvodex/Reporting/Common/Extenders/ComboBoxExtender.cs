/*
 * Searches a combo box's items for the first one the predicate accepts, returning default(T) when
 * none does.
 */
using System;
using System.Windows.Forms;

namespace Torvodex.Reporting.Common.Extenders
{
	public static class ComboBoxExtender
	{
		public static T FindItem< T >( this ComboBox combo, Func< T, bool > func )
		{
			foreach( T item in combo.Items ) {
				if( func( item ) ) {
					return item;
				}
			}
			return default( T );
		}
	}
}
