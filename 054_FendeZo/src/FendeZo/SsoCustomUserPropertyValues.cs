/*
 * Keeps SsoCustomUserPropertyValue objects in m_Collection, keyed by their Guid. Members are built
 * from data rows in CreateMember or made fresh in Add, both through the Root factory. Callers can
 * find a member by Guid (given as a string or as a Guid), by position through the typed
 * enumerator, or through Trashcan, which gathers deleted members into a separate read-only
 * collection. Public entry points run CheckTimeStamp and/or OnAccess first and rethrow any error
 * as COMTreeException.
 */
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
	/// CLASS SsoCustomUserPropertyValues
	/// </summary>
	[Description("The collection object for data type SsoCustomUserPropertyValue")]
	[Guid("999430cb-1344-4c5d-8e80-7a96ca03d32d")]
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class SsoCustomUserPropertyValues : DataCollectionBase
	{
		#region SsoCustomUserPropertyValuesEnumerator
		/// <summary>
		/// Wraps the untyped enumerator of m_Collection.Values and casts each Current to
		/// SsoCustomUserPropertyValue.
		/// </summary>
		internal class SsoCustomUserPropertyValuesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public SsoCustomUserPropertyValuesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoCustomUserPropertyValue Current
			{
				get 
				{
					object obj = baseEnumerator.Current;
					return (SsoCustomUserPropertyValue)obj;
				}
			}

			public void Reset()
			{
				 baseEnumerator.Reset();
			}
		}
		#endregion

		#region constructors

		/// <summary>
		/// Internal constructor
		/// 
		/// Use constructor internaly only
		///</summary>
		protected internal SsoCustomUserPropertyValues(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		#endregion

		/// <summary>
		/// The timestamp and access checks run before the enumerator is created, so Item goes
		/// through the same checks as the key lookups.
		/// </summary>
		internal SsoCustomUserPropertyValuesEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new SsoCustomUserPropertyValuesEnumerator(m_Collection.Values.GetEnumerator());
		}

		#region restricted methods
		
		/// <summary>
		/// ItemByGuid
		/// 
		/// The function returns the SsoCustomUserPropertyValue object with the given string key.
		/// A exception is raised if the key does not not exist.
		/// </summary>
		/// <remarks></remarks>
		[DispId(50000)]
		[Description("Returns a SsoCustomUserPropertyValue object by key. the function returns an exception if the key does not exist.")]
		public SsoCustomUserPropertyValue ItemByGuid(string key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// new Guid(key) throws for null or for text that is not in Guid format, and the
				// catch below wraps that exception as well.
				object ret = m_Collection[new System.Guid(key)];
				// A key that is not present comes back as null here and is reported as
				// MemberDoesNotExistOrIsNotAccessibleException.
				if (ret == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (SsoCustomUserPropertyValue)ret;
			}
			catch(Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
		
		internal SsoCustomUserPropertyValue ItemByGuid(Guid key)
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
				return (SsoCustomUserPropertyValue)ret;
			}
			catch(Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
		
		/// <summary>
		/// Item
		/// 
		/// The function returns the  SsoCustomUserPropertyValue object with the given numeric key.
		/// The function returns "Nothing" if not such SsoCustomUserPropertyValue object was found.
		/// </summary>
		/// <remarks></remarks>
		[DispId(50001)]
		[Description("Returns a SsoCustomUserPropertyValue object by numeric index. The function returns null if no SsoCustomUserPropertyValue object with the given index was found.")]
		public SsoCustomUserPropertyValue Item(int Index) 
		{
			try
			{
				// The count starts at -1 so the first member yielded is index 0; for Index 2 the
				// third member is returned. A negative or too-large index walks the whole
				// collection and returns null.
				int cnt = - 1;
				SsoCustomUserPropertyValue pItem = null;
				SsoCustomUserPropertyValuesEnumerator enu = GetStrongEnumerator();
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
		[Description("Returns the deleted SsoCustomUserPropertyValues which were moved to the trashcan. A checkin empties the trashcan.")]
		public SsoCustomUserPropertyValues Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// A temporary collection with no parent, marked read-only and as trash, that
				// shares this Root.
				SsoCustomUserPropertyValues tmpCollection = new SsoCustomUserPropertyValues(null, true);
				tmpCollection.m_isTrash = true;
				tmpCollection.SetRoot(Root);
				foreach(DictionaryEntry entry in m_trashcan)
				{
					SsoCustomUserPropertyValue c = (SsoCustomUserPropertyValue)entry.Value;
					// Null entries in m_trashcan are skipped.
					if (c != null) { tmpCollection.m_Collection.Add(c.Identification(), c); }
				}
				// When nothing is cached yet, Refresh(true) fills the trash collection and the
				// results are stored in m_trashcan for later calls. A failure is only logged.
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
				// An empty trashcan gives null, not an empty collection.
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

		#endregion restricted methods

		#region base overrides and protected members

		[ComVisible(false)]
		public override string ObjectType() { return "SsoPropertyValue"; }		
		internal override string IdentificationColumn() { return "ID"; }
		internal override bool IsSsoMember() { return true; }		
		internal override bool MultipleParentType() { return true; }
		internal override bool CheckoutEnabled() { return true; }
		internal SsoCustomUser Parent { get { return (SsoCustomUser)m_Parent; } }
		/// <summary>
		/// Builds a member from the row's ID column. Refresh(dr) is skipped only when the object is
		/// both valid and checked out, so the row data does not replace the local state of a
		/// checked-out member. If the StampStatus column is missing or cannot be converted, the
		/// exception is discarded and the object is returned without InitStatus or PostInitialize.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
			SsoCustomUserPropertyValue obj = Root.Factory.CreateSsoCustomUserPropertyValue(id, this, IsReadOnly);
			if (obj != null)
			{	
				if(!obj.IsValid || !obj.IsCheckedout)
				{
					obj.Refresh(dr);
				} 
			}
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
		#endregion

		#region public methods
		/// <summary>
		/// Add
		/// 
		/// Creates a new instance of a SsoCustomUserPropertyValue object as member of the collection.
		/// The function returns the SsoCustomUserPropertyValue object or "Nothing" if the collection is not writeable.
		/// </summary>
		/// <remarks></remarks>
		[DispId(50010)]
		[DescriptionAttribute("Create a new SsoCustomUserPropertyValue object and add it to the collection")]

		public SsoCustomUserPropertyValue Add()
		{
			try
			{
 				OnAccess();
 
				SsoCustomUserPropertyValue ret = null;

				// A read-only collection throws CollectionIsReadOnlyException instead of returning
				// null. Null comes back only when the factory returns null.
				if (!IsReadOnly)
				{
	 
	           		System.Guid guidID = Guid.NewGuid();
                    SsoCustomUserPropertyValue tmp = Root.Factory.CreateSsoCustomUserPropertyValue(guidID, this, IsReadOnly);
					if (tmp != null)
				    {
						tmp.InitStatus(EObjectStatus.New, true);			//set local so that SetChanged works
						// Must come after InitStatus, because the IDCombAuthObj setter only stores
						// the value when CanChange(true) allows it. The value links the new member
						// to its owner's identification.
						tmp.IDCombAuthObj = m_Parent.Identification();
						tmp.PostInitialize();
						// The member joins the collection only after PostInitialize has run.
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

		#endregion public methods
	}
}
