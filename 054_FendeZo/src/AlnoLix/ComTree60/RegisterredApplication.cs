/*
 * Represents one registered application record with an ID, a name, an optional description and a
 * key, read from and written to a data row whose column names are the MEMBER_ constants.
 * RefreshMember copies a row into the fields, and UpdateMember copies the fields back into the row
 * array by column name. Clear restores the field defaults after the base reset. Property setters
 * take effect only when CanChange(true) allows it, and then call SetChanged.
 * UpdateWithChildCollections saves the record only when it is valid and either checked out or new.
 */
#region library imports
using System;
using System.ComponentModel;
using System.Data;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.Tools.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Resource;
using AlnoLix.Replication;
using AlnoLix.Tools.XML;
#endregion

namespace AlnoLix.ComTree60
{
//---------------------------------------------------------------------------
// CLASS  RegisterredApplication
//---------------------------------------------------------------------------
[ClassInterface(ClassInterfaceType.AutoDual)]
[ComVisible(true)]
[Guid("0063720b-0cae-4145-be15-5bbdcb0616b8")]
[Description("Registerred Application for conditional security")]
public class RegisterredApplication : DataObjectBase
{       
  //---------------------------------------------------------------------------
  // Constants
  //---------------------------------------------------------------------------
  internal const string OBJECT_TYPE = "RegisterredApplication";
  internal const bool OBJECTGROUP_SSO = false;
  /// <summary>
  /// These column names are shared by RefreshMember and UpdateMember, so renaming one changes both
  /// the read and the write mapping.
  /// </summary>
  internal const string MEMBER_ID = "ID";
  internal const string MEMBER_NAME = "Name";
  internal const string MEMBER_DESCRIPTION = "Description";
  internal const string MEMBER_KEY = "Key";
  

  //---------------------------------------------------------------------------
  // Members
  //---------------------------------------------------------------------------
  private System.Guid m_ID;
  /// <summary>
  /// Name and Key start as empty strings while Description starts as null, and Clear restores
  /// exactly these defaults.
  /// </summary>
  private string m_Name = String.Empty;
  private string m_Description = null;
  private string m_Key = String.Empty;
  
  //---------------------------------------------------------------------------
  // Constructor
  //---------------------------------------------------------------------------
  protected internal RegisterredApplication(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
  {}
  
  //---------------------------------------------------------------------------
  // Protected read for all collection members used by collection
  //---------------------------------------------------------------------------
  [ComVisible(false)]
  public override System.Guid Identification(){return m_ID;}
  internal override void Identification(System.Guid ID){m_ID = ID;}
  internal override string IdentificationColumn(){return RegisterredApplication.MEMBER_ID;}
  internal override bool IsSsoMember(){return RegisterredApplication.OBJECTGROUP_SSO;}
  internal override bool MultipleParentType(){return true;}

  [ComVisible(false)]
  public override string IdentificationName()
  {OnAccess(); return m_Name;}
  [ComVisible(false)]
  public override string ObjectType()
  {return RegisterredApplication.OBJECT_TYPE;}
	[ComVisible(false)]
	public static string ObjectName() {return RegisterredApplication.OBJECT_TYPE;}
  
  protected override void RefreshCollections()
  {
  }
  
  //---------------------------------------------------------------------------
  // Properties
  //---------------------------------------------------------------------------
  
  [DispId(50000)]
  [Description("read-only ID of the data object")]
  public string ID{get{return m_ID.ToString();}}
  
  [DispId(50001)]
  [Description("Returns the parent object.")]
  public RegisterredApplications Parent{get{OnAccess(); return (RegisterredApplications)m_Parent;}}
  
  [DispId(50002)]
  [Description("return the RegisterredApplicationHistories collection")]
  public RegisterredApplicationHistories History
  {
    get
    {
      try
      {
	      // A fresh history collection is built and loaded for this record on every read of the
	      // property. Nothing is cached between reads, and any failure comes back as a
	      // COMTreeException.
	      RegisterredApplicationHistories history = new RegisterredApplicationHistories(this.Root);
	      history.Init(this);
	      return history;
	    }
      catch(Exception ex)
      {
        throw new COMTreeException(ex);
      }
    }
  }
  

	[DispId(120)]
	[Description("Unique name of the application")]
	public string Name
	{
		get
		{
			OnAccess();
			return m_Name;
		}
		set
		{
			// When CanChange(true) returns false the new value is dropped here without error.
			// Otherwise the value is stored and the object is marked changed; the Description and
			// Key setters follow the same pattern.
			if(CanChange(true))
			{
				{
					m_Name = value;
					SetChanged();
				}
			}
		}
	}


	[DispId(130)]
	[Description("Description of the registerred application")]
	public string Description
	{
		get
		{
			OnAccess();
			return m_Description;
		}
		set
		{
			if(CanChange(true))
			{
				{
					m_Description = value;
					SetChanged();
				}
			}
		}
	}


	[DispId(140)]
	[Description("Key to verify the correct application upto 100 chars")]
	public string Key
	{
		get
		{
			OnAccess();
			return m_Key;
		}
		set
		{
			// The setter itself does no length check on the key.
			if(CanChange(true))
			{
				{
					m_Key = value;
					SetChanged();
				}
			}
		}
	}
  
  //---------------------------------------------------------------------------
  // Unique member functions
  //---------------------------------------------------------------------------
  protected override bool MakeNameUnique()
  {
    return false;
  }
  //---------------------------------------------------------------------------
  // Protected read clear
  //---------------------------------------------------------------------------
  protected internal override void Clear()
  {
    // Base state is reset first, then this type's own fields go back to their declared defaults.
    base.Clear();
    {
      m_Name = String.Empty;
      m_Description = null;
      m_Key = String.Empty;
    }
  }

  //---------------------------------------------------------------------------
  // for refreshing a row
  //---------------------------------------------------------------------------
  internal override void RefreshMember(DataRow dr)
  {
    m_ID = DWConvertion.ToGuid(dr[RegisterredApplication.MEMBER_ID].ToString());
    // Name and Key are cast directly, so a DBNull in either column throws InvalidCastException.
    // Only Description maps DBNull to null.
    m_Name = (string)dr[RegisterredApplication.MEMBER_NAME];
    if(dr[RegisterredApplication.MEMBER_DESCRIPTION] is System.DBNull)
      m_Description = null;
    else
      m_Description = (string)dr[RegisterredApplication.MEMBER_DESCRIPTION];
    m_Key = (string)dr[RegisterredApplication.MEMBER_KEY];
  }
  
  //---------------------------------------------------------------------------
  // Protected update
  //---------------------------------------------------------------------------
  protected override void UpdateMember(DataTable dt, ref object[] arr)
  {
    // Makes sure lazy loading has run before the fields are copied into the row.
    if(this.LazyLoaded() == false)
      this.LoadLazyProperties(true);
    
    // Each field is placed by looking up its column index by name. A column absent from dt gives
    // index -1, and indexing arr with it throws IndexOutOfRangeException.
    arr[dt.Columns.IndexOf(RegisterredApplication.MEMBER_ID)] = m_ID;
    arr[dt.Columns.IndexOf(RegisterredApplication.MEMBER_NAME)] = m_Name;
    arr[dt.Columns.IndexOf(RegisterredApplication.MEMBER_DESCRIPTION)] = m_Description;
    arr[dt.Columns.IndexOf(RegisterredApplication.MEMBER_KEY)] = m_Key;
  }
  
  //---------------------------------------------------------------------------
  protected override void LoadLazy(DataRow dr, bool refresh)
  {
    bool isValid = this.IsValid;
  }

  //---------------------------------------------------------------------------
  // Update only constant members and collections
  //---------------------------------------------------------------------------
  internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
  {
    // Nothing is saved for an invalid object, or for one that is neither checked out nor new, and
    // true is still returned. False comes back only when Update itself reports failure.
    if(this.IsValid)
    {
      if(this.IsCheckedout || this.IsNew)
        if(!this.Update(throwException))
          return false;
    }

    return true;
  }

  //---------------------------------------------------------------------------
  // EOC
  //---------------------------------------------------------------------------
}
}
