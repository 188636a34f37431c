/*
 * Holds TextStyle objects by name in a hashtable created lazily on the first set. Lookups before
 * that, or for absent names, return null.
 */
using System.Collections;

namespace LansaRio.Common.Util.Document
{
	/// <summary>
	/// Summary description for TextStyleCollection.
	/// </summary>
	public class TextStyleCollection
	{
		private Hashtable _styles = null;

		public TextStyle this[string styleName] 
		{
			get
			{
				if (_styles!=null)
				{
					return (TextStyle)_styles[styleName];
				}
				else
					return null;
			}
			set
			{
				if (_styles==null)
				{
					_styles = new Hashtable(); 
				}
				// Setting an existing name overwrites the previous style.
				_styles[styleName] = value;            
			}
		}
	}
}
