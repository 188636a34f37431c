/*******************************************************************************
*   /folder/AleaRoles.cs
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
	/// AleaRoles Collection class.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(true)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
	[System.Runtime.InteropServices.Guid("082e734a-9db9-4c33-b2dc-06ebe5f4e6b3")]
	[System.ComponentModel.Description("The collection object for data type AleaRole")]
	public class AleaRoles : DataCollectionBase
	{
		/// <summary>
		/// contructor will be called by either project or an AleaRole
		/// </summary>
		/// <param name="Parent"></param>
		/// <param name="ReadOnly"></param>
		protected internal AleaRoles(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
			//init collection
		}

		/// <summary>
		/// Returns the enumerator for the collection.
		/// </summary>
		/// <returns></returns>
		internal AleaRolesEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp(); //refresh data if necessary
			OnAccess();
			return new AleaRolesEnumerator(m_Collection.Values.GetEnumerator());
		}

		/// <summary>
		/// Returns a AleaRole object by key. Returns an exception if no AleaRole object with the key was found. If the key is empty, the function returns null.
		/// </summary>
		/// <param name="Key"></param>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50000)]
		[System.ComponentModel.Description("Returns a AleaRole object by key. the function returns an exception if the key does not exist.")]
		public AleaRole ItemByGuid(string key)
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
					return (AleaRole)Item;
				}
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Returns a AleaRole by key. Returns an exception if no AleaRole object with the key was found. If the key is empty, the function returns null.
		/// </summary>
		/// <param name="key"></param>
		/// <returns></returns>
		internal AleaRole ItemByGuid(Guid key)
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
					return (AleaRole)Item;
				}
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Returns a AleaRole object by its index. If not found, the function returns null.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50001)]
		[System.ComponentModel.Description("Returns a AleaRole object by numeric index. The function returns null if no AleaRole object with the given index was found.")]
		public AleaRole Item(int Index)
		{
			try
			{
				int position = -1;

				AleaRole current = null;
				AleaRolesEnumerator enumerator = GetStrongEnumerator();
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
		/// Returns a AleaRole by its name. If not found, the function throws an exception.
		/// </summary>
		/// <param name="memberName"></param>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50002)]
		[System.ComponentModel.Description("Returns a AleaRole by name. Returns an exception if no AleaRole object with name memberName was found.")]
		public AleaRole ItemByName(string memberName)
		{
			try
			{
				CheckTimeStamp(); //refresh data if necessary
				OnAccess();
				AleaRole a = this.Name(memberName);
				if (a == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				else
				{
					return a;
				}
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Tests if the member described by name is contained in this collection.
		/// </summary>
		/// <param name="Key"></param>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50003)]
		[System.ComponentModel.Description("Tests if the member with the name is contained in this collection.")]
		public bool ContainsName(string name)
		{
			return (this.Name(name) != null);
		}

		private AleaRole Name(string membername)
		{
			if (membername == null)
			{
				return null;
			}
			else
			{
				AleaRole member = null;
				AleaRolesEnumerator enumerator = GetStrongEnumerator();
				while (enumerator.MoveNext())
				{
					member = enumerator.Current;
					if (member != null && member.Name != null && member.Name.ToUpper().Equals(membername.ToUpper()))
					{
						return member;
					}
				}

				return null;
			}
		}

	

		/// <summary>
		/// Returns the deleted AleaRoles which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50005)]
		[System.ComponentModel.Description("Returns the deleted AleaRoles which were moved to the trashcan. A checkin empties the trashcan.")]
		public AleaRoles Trashcan()
		{
			try
			{
				CheckTimeStamp(); //refresh data if necessary
				OnAccess();
				AleaRoles coll = new AleaRoles(null, true);
				coll.m_isTrash = true;
				coll.SetRoot(this.Root);
				foreach (DictionaryEntry de in m_trashcan)
				{
					AleaRole item = (AleaRole)de.Value;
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
			return "ProjectOrModelRole";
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
			return false;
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

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			Guid guid = new Guid(dr[this.IdentificationColumn()].ToString());
			AleaRole child = this.Root.Factory.CreateAleaRole(guid, this, IsReadOnly);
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
		/// Create a new AleaRole object and add it to the collection
		/// </summary>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50010)]
		[System.ComponentModel.Description("Create a new AleaRole object and add it to the collection")]
		public AleaRole Add()
		{
			try
			{
				OnAccess();

				AleaRole child = null;

				if (IsReadOnly == false)
				{
					Guid guid = System.Guid.NewGuid();
					AleaRole coll = this.Root.Factory.CreateAleaRole(guid, this, IsReadOnly); //no sso uses
					if (coll != null)
					{



						coll.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);

						// Objektbeziehung setzen

						if (this.m_Parent.GetType() == typeof(Alea))
							coll.Alea = (Alea)m_Parent;

					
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
		internal class AleaRolesEnumerator
		{
			public AleaRolesEnumerator(IEnumerator baseEnum)
				: base()
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public AleaRole Current
			{
				get
				{
					Object Item = baseEnumerator.Current;
					return (FendeZo.AleaRole)Item;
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
