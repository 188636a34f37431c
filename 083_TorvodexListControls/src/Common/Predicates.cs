/*
 * Builds predicates that match a node by equal ID, or by Text comparing equal to a name.
 */
using System;

namespace Torvodex.ListControls.Common
{
	public static class Predicates
	{
		public static Predicate<INode>		ByID( int id )
		{
			return n => n.ID == id;
		}

		public static Predicate<ITreeNode>	ByText( string name )
		{
			return n => String.Compare( n.Text , name ) == 0;
		}

	}
}
