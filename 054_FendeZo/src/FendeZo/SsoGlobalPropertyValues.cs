using System;
using System.Data;
using System.Collections;
using System.Runtime.InteropServices;
using System.ComponentModel;
using FendeZo;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary.Database;
using AlnoLix.Resource;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace FendeZo
{
	/// <summary>
	/// CLASS SsoGlobalPropertyValues
	/// </summary>
	[Description("The collection object for data type SsoGlobalPropertyValue")]
	[Guid("e41304cc-0fe3-41da-8381-0b390a0b5faa")]
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class SsoGlobalPropertyValues : DataCollectionBase
	{	
		
		/// <summary>
		/// Internal constructor
		/// 
		///</summary>
		/// <param name="Parent">the parent DataObjectBase object</param>
		/// <param name="ReadOnly">the result object will be set to read only</param>
		protected internal SsoGlobalPropertyValues(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		#region SsoGlobalPropertyValuesEnumerator
		/// <summary>
		/// Typed wrapper over the dictionary's value enumerator. Current casts each entry to
		/// SsoGlobalPropertyValue, so the collection must hold only that type.
		/// </summary>
		internal class SsoGlobalPropertyValuesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public SsoGlobalPropertyValuesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoGlobalPropertyValue Current
			{
				get 
				{
					object obj = baseEnumerator.Current;
					return (SsoGlobalPropertyValue)obj;
				}
			}

			public void Reset()
			{
				 baseEnumerator.Reset();
			}
		}
		#endregion

		/// <summary>
		/// The timestamp check and access hook run before the enumerator is handed out. As a
		/// result, Item and any other walk see the current contents.
		/// </summary>
		internal SsoGlobalPropertyValuesEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			
			OnAccess();
			return new SsoGlobalPropertyValuesEnumerator(m_Collection.Values.GetEnumerator());
		}

		/// <summary>
		/// ItemByGuid
		/// 
		/// The function returns the SsoGlobalPropertyValue object with the given string key.
		/// A exception is raised if the key does not not exist.
		/// </summary>
		/// <remarks></remarks>
		[DispId(50000)]
		[Description("Returns a SsoGlobalPropertyValue object by key. the function returns an exception if the key does not exist.")]
		public SsoGlobalPropertyValue ItemByGuid(string key)
		{
			try
			{
				CheckTimeStamp();
				
				OnAccess();

				// new Guid(key) throws FormatException for a malformed string or a null key. That
				// exception is wrapped into COMTreeException like a missing member.
				object ret = m_Collection[new System.Guid(key)];
				if (ret == null)
				{
					// A missing key is an error here. Item(int) instead returns null when the
					// index is out of range.
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				
				return (SsoGlobalPropertyValue)ret;
			}
			catch(Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
		
		internal SsoGlobalPropertyValue ItemByGuid(Guid key)
		{
			try
			{
				CheckTimeStamp();
				
				OnAccess();

				object ret = m_Collection[key];
				if (ret == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				
				return (SsoGlobalPropertyValue)ret;
			}
			catch(Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
		
		/// <summary>
		/// Item
		/// 
		/// The function returns the  SsoGlobalPropertyValue object with the given numeric key.
		/// The function returns "Nothing" if not such SsoGlobalPropertyValue object was found.
		/// </summary>
		/// <remarks></remarks>
		[DispId(50001)]
		[Description("Returns a SsoGlobalPropertyValue object by numeric index. The function returns null if no SsoGlobalPropertyValue object with the given index was found.")]
		public SsoGlobalPropertyValue Item(int Index) 
		{
			try
			{
				// The count starts at -1 so the first element matches index 0. A negative index,
				// or one past the end, walks the whole collection and returns null, so the lookup
				// is O(n).
				int cnt = - 1;
				SsoGlobalPropertyValue pItem = null;
				SsoGlobalPropertyValuesEnumerator enu = GetStrongEnumerator();
				while (enu.MoveNext())
				{
					cnt = cnt + 1;
					pItem = enu.Current;
					
					if (cnt == Index)
					{
						return pItem;
					}
				}
				
				return null;
			}
			catch(Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Trashcan
		/// </summary>
		/// <returns></returns>
		/// <remarks></remarks>
		[DispId(50005)]
		[Description("Returns the deleted SsoGlobalPropertyValues which were moved to the trashcan. A checkin empties the trashcan.")]
		public SsoGlobalPropertyValues Trashcan()
		{
			try
			{
				CheckTimeStamp();
				
				OnAccess();

				// The trash view is a new read-only collection with no parent. It is bound to the
				// same Root so its members still resolve.
				SsoGlobalPropertyValues tmpCollection = new SsoGlobalPropertyValues(null, true);
				tmpCollection.m_isTrash = true;
				tmpCollection.SetRoot(Root);

				foreach(DictionaryEntry entry in m_trashcan)
				{
					SsoGlobalPropertyValue c = (SsoGlobalPropertyValue)entry.Value;
					// Null entries in the trashcan are skipped. Add throws on a duplicate
					// identification.
					if (c != null) { tmpCollection.m_Collection.Add(c.Identification(), c); }
				}

				// When nothing is cached in memory, the trashcan is loaded from storage and cached
				// back into m_trashcan. Load errors are only logged, so the method then returns
				// null instead of throwing.
				if (tmpCollection.Count == 0) 
				{
					try
					{
						tmpCollection.Refresh(true);
						foreach(DataObjectBase my in tmpCollection)
						{
							m_trashcan[my.Identification()] = my;
						}
					}
					catch(Exception ex) 
					{
						LOG.WriteError(ex);
					}
				}
				// An empty trashcan yields null, not an empty collection.
				if (tmpCollection.Count == 0) 
				{
					return null;
				}
				else
				{
					return tmpCollection;
				}
			}
			catch(Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// base overrides and protected members
		/// </summary>
		[ComVisible(false)]
		public override string ObjectType()
		{
			return "SsoGlobalPropertyValue";
		}

		
		/// <summary>
		/// Only in collections containing extern objects this method is not overwritten from class DataCollectionBase 
		/// </summary>
		/// <returns>Returns the identification column</returns>
		internal override string IdentificationColumn()
		{
			return "ID";
		} // IdentificationColumn()

		/// <summary>
		/// Only in SSO-collections this method is not overwritten from class DataObjectBase 
		/// </summary>
		internal override bool IsSsoMember()
		{
			return true;
		}

		/// <summary>
		/// Only in collections containing multi parent types this method is not overwritten from class DataCollectionBase 
		/// </summary>
		/// <returns>True if the collection contains multi parent types</returns>
		internal override bool MultipleParentType()
		{
			return true;
		} // MultipleParentType()

		/// <summary>
		/// Only in collection objects allowed to be checked-out this method is not overwritten from class DataObjectBase 
		/// </summary>
		/// <returns>Returns if collection may be checked-out</returns>		
		internal override bool CheckoutEnabled()
		{
			return true;
		}

		/// <summary>
		/// virtual function for creating new members in IEnumerator
		/// </summary>
		/// <param name="dr">the data row</param>
		/// <returns>A SsoGlobalPropertyValue object</returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column must hold a Guid string, otherwise the constructor throws before any
			// object is created.
			System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
			SsoGlobalPropertyValue obj = Root.Factory.CreateSsoGlobalPropertyValue(id, this, IsReadOnly);
			if (obj != null)
			{	
				// A valid checked-out object is not refreshed from the row, so local uncommitted
				// edits survive a reload.
				if(!obj.IsValid || !obj.IsCheckedout)
				{
					obj.Refresh(dr);
				} 
			}
			// A missing or non-numeric StampStatus column, or a null obj, is swallowed here. In
			// that case the object is returned without a status or post-initialisation.
			try
			{
				EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status, false);
				obj.PostInitialize();
			}
			catch(Exception)
			{
			}
			return obj;
		}

		/// <summary>
		/// Add
		/// 
		/// Creates a new instance of a SsoGlobalPropertyValue object as member of the collection.
		/// The function returns the SsoGlobalPropertyValue object or "Nothing" if the collection is not writeable.
		/// </summary>
		/// <remarks></remarks>
		[DispId(50010)]
		[DescriptionAttribute("Create a new SsoGlobalPropertyValue object and add it to the collection")]

		public SsoGlobalPropertyValue Add()
		{
			try
			{
 				OnAccess();
 
				SsoGlobalPropertyValue ret = null;

				// A read-only collection throws instead of returning null, despite the summary
				// above.
				if (!IsReadOnly)
				{
	 
	           		System.Guid guidID = Guid.NewGuid();
                    SsoGlobalPropertyValue tmp = Root.Factory.CreateSsoGlobalPropertyValue(guidID, this, IsReadOnly);
					if (tmp != null)
				    {
						// The new object gets a fresh Guid and is marked local and changed before
						// it joins the collection. Later setters call SetChanged, which relies on
						// that status.
						tmp.InitStatus(EObjectStatus.New, true);			//set local so that SetChanged works
						tmp.PostInitialize();
						AddMemberToCollection(tmp);
						ret = tmp;
				    }    				
				}
				else
				{
					throw new CollectionIsReadOnlyException(ObjectType());
				}

				return ret;
			}
			catch(Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
	}
}
