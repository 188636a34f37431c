/*
 * Defines two COM-visible types. SsoPermissionHistory is a read-only snapshot of one stored
 * SsoPermission version: RefreshMember copies its columns from a data row, and each property loads
 * the object through the base class on first use. SsoCustomUsers is the collection of
 * SsoCustomUser objects that DataCollectionBase keeps in m_Collection keyed by Guid. Its public
 * lookups call CheckTimeStamp and OnAccess before reading. CreateMember builds members from rows
 * through Root.Factory, and Add creates new unsaved members. Errors surfacing to COM are wrapped
 * in COMTreeException.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using AlnoLix.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;
using System.Runtime.InteropServices;

namespace FendeZo
{
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("6d60eb0a-1612-496f-b6fc-846ee47f4160")]
	[ComVisible(true)]
	#pragma warning disable 0659
    [Description("SsoPermissionHistory containing an old version of SsoPermission ")]public class SsoPermissionHistory : HistoryBase
	{
	    private Guid m_ID;
		private String m_Name;
		private String m_Description;
		private String m_XMLDefinition;
		private Guid m_IDXMLDefinition;
	 
        internal  SsoPermissionHistory(Root root, DataObjectBase Parent) : base(root, Parent){}
        
        
		/// <summary>
		/// Copies one row into the fields. Name is cast without a DBNull check, so the row must
		/// carry a value there. The three optional columns fall back to null or Guid.Empty when
		/// DBNull.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
		    m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_Name = (String)dr["Name"];
			if (!(dr["Description"] is System.DBNull))
				m_Description = (String)dr["Description"];
			else 
				m_Description = null;
			if (!(dr["XMLDefinition"] is System.DBNull))
				m_XMLDefinition = (String)dr["XMLDefinition"];
			else 
				m_XMLDefinition = null;
			// A missing reference is kept as Guid.Empty, so the IDXMLDefinition property still
			// returns the string form of a Guid, never null.
			if (!(dr["IDXMLDefinition"] is System.DBNull))
				m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
			else 
				m_IDXMLDefinition = Guid.Empty;
				
		}
		
	    [DispId(100)]
        
	    [Description("ID of the object")]public string ID
		{
			// Each getter loads the members on first access while Loaded is false, then returns
			// the cached field; any failure, including one from loading, is rethrown as
			// COMTreeException.
			get {try {if (!Loaded)GetMembers();return m_ID.ToString();} catch(Exception ex) { throw new COMTreeException(ex);}}
		}
		[DispId(110)]
	    
		[Description("Name of the SSO Permission")]public string Name
		{
			get {try {if (!Loaded)GetMembers();return m_Name;} catch(Exception ex) { throw new COMTreeException(ex);}}
		}
		[DispId(120)]
	    
		[Description("Description of the SSO permission")]public string Description
		{
			get {try {if (!Loaded)GetMembers();return m_Description;} catch(Exception ex) { throw new COMTreeException(ex);}}
		}
		[DispId(130)]
	    
		[Description("XML document containing the language specific display names and the value range")]public string XMLDefinition
		{
			get {try {if (!Loaded)GetMembers();return m_XMLDefinition;} catch(Exception ex) { throw new COMTreeException(ex);}}
		}
		[DispId(140)]
	    
		[Description("Referenced ID of the XML definition")]public string IDXMLDefinition
		{
			get {try {if (!Loaded)GetMembers();return m_IDXMLDefinition.ToString();} catch(Exception ex) { throw new COMTreeException(ex);}}
		}
	}

	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("7996d3a7-484d-4a31-8727-33482b7e5bcf")]
	[ComVisible(true)]
    [Description("The collection object for data type SsoCustomUser")]public class SsoCustomUsers : DataCollectionBase
	{
	    
		/// <summary>
		/// ReadOnly is passed to the base and later read back as IsReadOnly, which Add checks
		/// before creating anything.
		/// </summary>
		protected internal SsoCustomUsers( DataObjectBase Parent , bool ReadOnly): base(Parent, ReadOnly){}

	    internal SsoCustomUsersEnumerator GetStrongEnumerator()
	    {
	        // Checks the time stamp and registers the access before handing out the enumerator, so
	        // Item and the name search also go through these checks.
	        CheckTimeStamp(); 
	        OnAccess();
	        return new SsoCustomUsersEnumerator(m_Collection.Values.GetEnumerator());
	    }

	    internal class SsoCustomUsersEnumerator
	    {
	        IEnumerator baseEnumerator;
        	
	        public SsoCustomUsersEnumerator(IEnumerator baseEnum)
	        {
	            this.baseEnumerator = baseEnum;
	        }

	        public  bool MoveNext()
	        {
	            return baseEnumerator.MoveNext();
	        }
        	
	        public SsoCustomUser Current
	        {
	            get
	            {
                    object o = baseEnumerator.Current;
                    // m_Collection.Values holds the members themselves, so no DictionaryEntry
                    // unwrapping is needed here, unlike the history collections.
                    return (SsoCustomUser)o;
	            }
	        }
        	
	        public void Reset()
	        {
	            baseEnumerator.Reset();
	        }
	    }
		[DispId(50000)]
        [Description("Returns a SsoCustomUser object by key. the function returns an exception if the key does not exist.")]public SsoCustomUser ItemByGuid(string key)
		{
			try
			{
				CheckTimeStamp(); 
				OnAccess();
				// new Guid throws on a string that is not a Guid. That exception, like the
				// missing-member one below, reaches the caller wrapped in COMTreeException.
				object o = m_Collection[new Guid(key)];
				if (o == null)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				else
					return (SsoCustomUser)o;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
		internal SsoCustomUser ItemByGuid(Guid key)
		{
			try
			{
				CheckTimeStamp(); 
				OnAccess();
				object o = m_Collection[key];
				if (o == null)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				else
					return (SsoCustomUser)o;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
	    [DispId(50001)]
        [Description("Returns a SsoCustomUser object by numeric index. The function returns null if no SsoCustomUser object with the given index was found.")]public SsoCustomUser Item(int Index)
		{
			try
			{
				// Index 0 is the first value the enumerator yields; an index beyond the last
				// member returns null rather than throwing.
				int RET = -1;
				SsoCustomUser o = null;
            		
				SsoCustomUsersEnumerator enumer = GetStrongEnumerator();
				while (enumer.MoveNext())
				{
				    RET++;
				    o =  enumer.Current;
					if (RET == Index)
						return o;
				}
				return null;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
		[DispId(50002)]
        [Description("Returns a SsoCustomUser by name. Returns an exception if no SsoCustomUser object with name memberName was found.")]public SsoCustomUser ItemByName(string memberName)
		{
			try
			{
				CheckTimeStamp(); 
				OnAccess();
				// Unlike ContainsName, a miss here raises
				// MemberDoesNotExistOrIsNotAccessibleException with the requested name.
				SsoCustomUser o = Name(memberName);
				if (o == null)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				else
					return o;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
		[DispId(50003)]
        [Description("Tests if the member with the name is contained in this collection.")]public bool ContainsName(string name)
		{
			return  (Name(name) != null);
		}

		private SsoCustomUser Name(string membername)
		{
	        // A null name finds nothing, so ContainsName(null) returns false.
	        if (membername == null) return null;
		    SsoCustomUser mo = null;

		    SsoCustomUsersEnumerator enumer = GetStrongEnumerator();
			while (enumer.MoveNext())
			{
				mo = enumer.Current;
				// Names are compared after ToUpper on both sides, so "admin" finds "Admin";
				// members with a null Name are skipped.
				if (mo != null && mo.Name != null && mo.Name.ToUpper().Equals(membername.ToUpper()) )
				    return mo;
			}
			return null;
		}
		
		[DispId(50005)]
        [Description("Returns the deleted SsoCustomUsers which were moved to the trashcan. A checkin empties the trashcan.")]public SsoCustomUsers Trashcan()
		{
			try
			{
				CheckTimeStamp(); 
				OnAccess();
				// The result is a separate read-only collection with no parent, sharing the root;
				// it holds the same member objects as the trashcan.
				SsoCustomUsers dec = new SsoCustomUsers(null, true);
				dec.m_isTrash = true;
				dec.SetRoot(Root);
				
				foreach (var entry in this.m_trashcan)
				{
				    SsoCustomUser mo = (SsoCustomUser)((DictionaryEntry)entry).Value;
					if (mo != null)
						dec.m_Collection.Add(mo.Identification(), mo);
				}
				
				// When the in-memory trashcan is empty, the deleted members are read from the
				// store. Each one is cached into m_trashcan so a later call finds them without
				// reloading.
				if (dec.Count == 0)
				{
				    try
				    {
				        dec.Refresh(true);
				        foreach(DataObjectBase mo in dec)
				            this.m_trashcan[mo.Identification()] = mo;
				    }
				    catch (Exception ex)
				    {
				        // A failed reload is only logged, so Trashcan then returns null instead of
				        // throwing.
				        Log.LOG.WriteError(ex);
				    }
				}
		        // An empty trashcan is reported as null, not as an empty collection.
		        return ((dec.Count==0)?null:dec);
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
		
        [ComVisible(false)]
		public override string ObjectType()
		{
			// Names the member type in exceptions raised by this collection.
			return "SsoCustomUser";
		}

		internal override string IdentificationColumn()
		{
			// The column CreateMember reads each member's Guid key from.
			return "ID";
		}

		internal override bool IsSsoMember()
		{
			return true;
		}

		internal override Boolean MultipleParentType()
		{
			return true;
		}
		internal override Boolean CheckoutEnabled()
		{
			return true;
		}

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column is converted through its string form, so it must hold text that parses
			// as a Guid.
			Guid key = new Guid(dr[IdentificationColumn()].ToString());
			SsoCustomUser o = Root.Factory.CreateSsoCustomUser(key, this, IsReadOnly);
			if (o != null) {
			    // A member that is valid and checked out is left untouched, so its in-memory state
			    // is not overwritten by the row.
			    if (!o.IsValid || !o.IsCheckedout)
				o.Refresh(dr);
			}

			// Any exception from reading StampStatus, setting the status or PostInitialize is
			// ignored and the member is still returned. If the factory gave null, the call on o
			// throws inside this block and null is returned.
			try
			{
                AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                o.InitStatus(status, false);
				o.PostInitialize();
			}
			catch(Exception )
			{
			}
			
			return o;
		}

	    [DispId(50010)]
	    [Description("Create a new SsoCustomUser object and add it to the collection")]
	    public SsoCustomUser Add()
		{
			try
			{
				OnAccess();
				SsoCustomUser o = null;
				if (!IsReadOnly)
				{
				    // A fresh Guid becomes the key of the new member before it is stored.
				    Guid key = Guid.NewGuid();
				    SsoCustomUser newObjCas = Root.Factory.CreateSsoCustomUser(key, this, IsReadOnly);
					if (newObjCas != null)
					{
						// The member starts with status New and is added to m_Collection only
						// after PostInitialize. If the factory returns null, Add returns null
						// without adding anything.
						newObjCas.InitStatus(EObjectStatus.New, true);
						newObjCas.PostInitialize();
						AddMemberToCollection(newObjCas);
						o = newObjCas;
					}
				}
				else
					throw new CollectionIsReadOnlyException( ObjectType());
				return o;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
	}
}
