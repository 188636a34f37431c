/*******************************************************************************
*   /folder/SsoManualUserRoles.cs
*   AlnoLix.COMTree
*   5.4.0.4;28FEB06 
********************************************************************************/

using System;
using System.Collections;
//Die COM Klassen int der Datei schließen immer mit einem zum Projektnamen gleichen Namespace ab.
//Diese Bezeichnung kann im Projekt festgelegt werden und sollte zumindest über die gesamte Dekomposition identisch sein.
using FendeZo;


namespace FendeZo
{

	/// <summary>
	/// SsoManualUserRoles Collection class.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(true)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
	[System.Runtime.InteropServices.Guid("3b360863-3740-47e6-962b-7d7924e6c232")]
	[System.ComponentModel.Description("The collection object for data type SsoManualUserRole")]
	public class SsoManualUserRoles : DataCollectionBase
	{
		/// <summary>
		/// contructor will be called by either project or an SsoManualUserRole
		/// </summary>
		/// <param name="Parent"></param>
		/// <param name="ReadOnly"></param>
		protected internal SsoManualUserRoles(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
			//init collection
		}

		/// <summary>
		/// Returns the enumerator for the collection.
		/// </summary>
		/// <returns></returns>
		internal SsoManualUserRolesEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp(); //refresh data if necessary
			OnAccess();
			return new SsoManualUserRolesEnumerator(m_Collection.Values.GetEnumerator());
		}

		/// <summary>
		/// Returns a SsoManualUserRole object by key. Returns an exception if no SsoManualUserRole object with the key was found. If the key is empty, the function returns null.
		/// </summary>
		/// <param name="Key"></param>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50000)]
		[System.ComponentModel.Description("Returns a SsoManualUserRole object by key. the function returns an exception if the key does not exist.")]
		public SsoManualUserRole ItemByGuid(string key)
		{
			try
			{
				CheckTimeStamp(); //refresh data if necessary
				OnAccess();
				Object Item = m_Collection[new Guid(key)];
				if (Item == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				else
				{
					return (SsoManualUserRole)Item;
				}
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Returns a SsoManualUserRole by key. Returns an exception if no SsoManualUserRole object with the key was found. If the key is empty, the function returns null.
		/// </summary>
		/// <param name="key"></param>
		/// <returns></returns>
		internal SsoManualUserRole ItemByGuid(Guid key)
		{
			try
			{
				CheckTimeStamp(); //refresh data if necessary
				OnAccess();
				Object Item = m_Collection[key];
				if (Item == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				else
				{
					return (SsoManualUserRole)Item;
				}
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Returns a SsoManualUserRole object by its index. If not found, the function returns null.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50001)]
		[System.ComponentModel.Description("Returns a SsoManualUserRole object by numeric index. The function returns null if no SsoManualUserRole object with the given index was found.")]
		public SsoManualUserRole Item(int Index)
		{
			try
			{
				int position = -1;

				SsoManualUserRole current = null;
				SsoManualUserRolesEnumerator enumerator = GetStrongEnumerator();
				while (enumerator.MoveNext())
				{
					position++;
					current = enumerator.Current;

					if (position == Index)
						return current;
				}

				return null;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		
		/// <summary>
		/// Returns the deleted SsoManualUserRoles which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50005)]
		[System.ComponentModel.Description("Returns the deleted SsoManualUserRoles which were moved to the trashcan. A checkin empties the trashcan.")]
		public SsoManualUserRoles Trashcan()
		{
			try
			{
				CheckTimeStamp(); //refresh data if necessary
				OnAccess();
				SsoManualUserRoles coll = new SsoManualUserRoles(null, true);
				coll.m_isTrash = true;
				coll.SetRoot(this.Root);
				foreach (DictionaryEntry de in m_trashcan)
				{
					SsoManualUserRole item = (SsoManualUserRole)de.Value;
					if (item != null)
					{
						coll.m_Collection.Add(item.Identification(), item);
					}

				}

				if (coll.Count == 0)
				{
					try
					{
						coll.Refresh(true);
						foreach(DataObjectBase dob in coll)
						{
							m_trashcan[dob.Identification()]=dob;
						}
					}
					catch (Exception ex)
					{
						AlnoLix.Tools.Log.LOG.WriteError(ex);
					}
				}

				if (coll.Count > 0)
				{
					return coll;
				}
				else
				{
					return null;
				}
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		#region inherited abstract methods
		/// <summary>
		/// Always returns the type name of the collection.
		/// </summary>
		/// <returns></returns>
		[System.Runtime.InteropServices.ComVisible(false)]
		public override string ObjectType()
		{
			return "SsoRoleAuthenticationObj";
		}

		/// <summary>
		/// Returns the name of the identification column in the mother table (used to construct the initialization statement)
		/// </summary>
		/// <returns></returns>
		internal override string IdentificationColumn()
		{
			return "ID";
		}


		#region DataObjectBase Members

		internal override bool IsSsoMember()
		{
			return true;
		}

		#endregion

		internal override bool MultipleParentType()
		{
			return true;
		}
		#region DataCollectionBase Members

		internal override bool CheckoutEnabled()
		{
			return true;
		}

		#endregion

		#region DataObjectBase Members
		internal DataObjectBase Parent
		{
			get { return this.m_Parent; }
		}
        
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			Guid guid = new Guid(dr[this.IdentificationColumn()].ToString());
			SsoManualUserRole child = this.Root.Factory.CreateSsoManualUserRole(guid, this, IsReadOnly);
			if (child != null)
			{
				if (!child.IsValid || !child.IsCheckedout)
				{
					child.Refresh(dr);
				}
			}
			//Change status to correct status
			try
			{
				AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
				child.InitStatus(status, false);
				child.PostInitialize();
			}
			catch (Exception)
			{

			}
			return child;
		}
		#endregion
		#endregion
		/// <summary>
		/// Create a new SsoManualUserRole object and add it to the collection
		/// </summary>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50010)]
		[System.ComponentModel.Description("Create a new SsoManualUserRole object and add it to the collection")]
		public SsoManualUserRole Add()
		{
			try
			{
				OnAccess();

				SsoManualUserRole child = null;

				if (IsReadOnly == false)
				{
					Guid guid = System.Guid.NewGuid();
					SsoManualUserRole coll = this.Root.Factory.CreateSsoManualUserRole(guid, this, IsReadOnly); //no sso uses
					if (coll != null)
					{



						coll.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);

						// Objektbeziehung setzen

						if (this.m_Parent.GetType() == typeof(SsoManualUser))
							coll.SsoManualUser = (SsoManualUser)m_Parent;

						if (this.m_Parent.GetType() == typeof(SsoRole))
							coll.SsoRole = (SsoRole)m_Parent;

					
						coll.PostInitialize();
						this.AddMemberToCollection(coll);
						child = coll;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException(ObjectType());
				}
				return child;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}


		internal class SsoManualUserRolesEnumerator
		{
			public SsoManualUserRolesEnumerator(IEnumerator baseEnum)
				: base()
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoManualUserRole Current
			{
				get
				{
					Object Item = baseEnumerator.Current;
					return (FendeZo.SsoManualUserRole)Item;
				}
			}

			private IEnumerator baseEnumerator;

			public void Reset()
			{
				baseEnumerator.Reset();
			}

		}


	} //End of the class
}
