/*
 * Holds one read-only historical copy of a custom group's property value: two referenced IDs plus
 * a string, XML or binary payload. The fields are filled only by RefreshMember from a DataRow.
 * Each getter first calls GetMembers while Loaded is false, then returns the field. Every getter
 * wraps a failure in COMTreeException, and no setters exist, so callers can read a history entry
 * but never change it.
 */
using System;
using AlnoLix.Tools;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;
using ServerLib40;

namespace FendeZo
{
	[ComVisible(true), GuidAttribute("db0a09b1-c0bf-416c-bb5b-62ccc164263d"), ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("SsoCustomGroupPropertyValueHistory containing an old version of SsoCustomGroupPropertyValue ")]
	public class SsoCustomGroupPropertyValueHistory : HistoryBase
	{
		 private System.Guid m_ID ;
		 private System.Guid m_IDSsoPropertyDefinition ;
		 private System.Guid m_IDCombAuthObj ;
		 private string m_StringValue ;
		 private string m_XmlValue ;
		 private byte[] m_BinaryValue ;

			/// <summary>
			/// The root and the parent are passed to HistoryBase; no field holds data until
			/// RefreshMember runs.
			/// </summary>
			internal SsoCustomGroupPropertyValueHistory(Root root, DataObjectBase Parent) :
				base(root, Parent)
			{
			}


      internal override void RefreshMember(DataRow dr)
      {

          // The three ID columns are passed to DWConvertion.ToGuid as raw values, not as strings.
          m_ID = DWConvertion.ToGuid(dr["ID"]); 
          m_IDSsoPropertyDefinition = DWConvertion.ToGuid(dr["IDSsoPropertyDefinition"]); 
          m_IDCombAuthObj = DWConvertion.ToGuid(dr["IDCombAuthObj"]); 
           // Each payload column may be DBNull; DBNull maps to a null field, so the matching
           // getter returns null.
           if (! (dr["StringValue"] is System.DBNull))
               m_StringValue = (string)dr["StringValue"];
           else
			   m_StringValue = null;
           if (! (dr["XmlValue"] is System.DBNull))
               m_XmlValue = (string)dr["XmlValue"];
           else
			   m_XmlValue = null;
           if (! (dr["BinaryValue"] is System.DBNull))
               m_BinaryValue = (byte[])dr["BinaryValue"];
           else
			   m_BinaryValue = null;

      }



	  /// <summary>
	  /// ID of the object
	  /// </summary>
      [Description("ID of the object")]
      [DispId(100)]
      public string ID
      {
          get
          {
              try
              {
                  // GetMembers runs first whenever Loaded is false, so the field is read only
                  // after that load attempt.
                  if (!Loaded)
                     GetMembers();
                  // Guid.ToString gives the 36-character hyphenated lowercase form.
                  return m_ID.ToString();
              }
              catch (System.Exception ex)
              {
                  // The original exception is kept inside the COMTreeException that is passed to
                  // the caller.
                  throw new COMTreeException(ex);
              }
          }
      }


	  /// <summary>
	  /// Referenced ID of the user property definition
	  /// </summary>
      [Description("Referenced ID of the user property definition")]
      [DispId(110)]
      public string IDSsoPropertyDefinition
      {
          get
          {
              try
              {
                  if (!Loaded)
                     GetMembers();
                  return m_IDSsoPropertyDefinition.ToString();
              }
              catch (System.Exception ex)
              {
                  throw new COMTreeException(ex);
              }
          }
      }


	  /// <summary>
	  /// Referenced ID of Sso authentication object
	  /// </summary>
      [Description("Referenced ID of Sso authentication object")]
      [DispId(120)]
      public string IDCombAuthObj
      {
          get
          {
              try
              {
                  if (!Loaded)
                     GetMembers();
                  return m_IDCombAuthObj.ToString();
              }
              catch (System.Exception ex)
              {
                  throw new COMTreeException(ex);
              }
          }
      }


	  /// <summary>
	  /// String value if property definition is set to string data type, can be null
	  /// </summary>
      [Description("String value if property definition is set to string data type, can be null")]
      [DispId(130)]
      public string StringValue
      {
          get
          {
              try
              {
                  if (!Loaded)
                     GetMembers();
                  return m_StringValue;
              }
              catch (System.Exception ex)
              {
                  throw new COMTreeException(ex);
              }
          }
      }


	  /// <summary>
	  /// Xml if property definition is set to be of xml data type, can be null
	  /// </summary>
      [Description("Xml if property definition is set to be of xml data type, can be null")]
      [DispId(140)]
      public string XmlValue
      {
          get
          {
              try
              {
                  if (!Loaded)
                     GetMembers();
                  // The XML is returned as the raw stored string; nothing is parsed here.
                  return m_XmlValue;
              }
              catch (System.Exception ex)
              {
                  throw new COMTreeException(ex);
              }
          }
      }


	  /// <summary>
	  /// Binary value, if property definition set to data type binary, can be null
	  /// </summary>
      [Description("Binary value, if property definition set to data type binary, can be null")]
      [DispId(150)]
      public byte[] BinaryValue
      {
          get
          {
              try
              {
                  if (!Loaded)
                     GetMembers();
                  // The same array reference stored by RefreshMember is returned, so a caller that
                  // changes its bytes changes this object's data too.
                  return m_BinaryValue;
              }
              catch (System.Exception ex)
              {
                  throw new COMTreeException(ex);
              }
          }
      }


	}

} //end of root namespace declaration
