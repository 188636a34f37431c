/*
 * Typed view over the base ArrayList for AuthorizationObject items. Adding and removing are
 * internal to the assembly, and Clear is re-declared private so it cannot be reached through this
 * type.
 */
using System.Collections.Generic;
 
namespace AlnoLix.Tools.SSO
{
	/// <summary>
	/// The COlelction of AuthorizationObject
	/// </summary>
	public class AuthorizationObjectCollection: ArrayListCollectionBase
	{
		public AuthorizationObjectCollection()
		{
		}

		public AuthorizationObject this[int index]
		{
			get
			{
				return (AuthorizationObject)  this.m_refArrayList[index];
			}
		}

		internal void Add(AuthorizationObject authoObject)
		{
			this.m_refArrayList.Add(authoObject);
		}
		internal void Remove(AuthorizationObject authoObject)
		{
			this.m_refArrayList.Remove(authoObject);
		}
		new private  void Clear()
		{
			base.Clear();
		}
	}
}
