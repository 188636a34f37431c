using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Logging;
using AlnoLix.Tools;
using AlnoLix.Tools.Base;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Beschreibung einer ModellStatusBarItemType.
	///</summary>
	public class VisualFrameworkStatusBarItemType : DataObjectBase
	{
		#region statische definitionen der Objekteigenschaften

			// Definitionen der Klasse
			internal const string CLASSNAME = "VisualFrameworkStatusBarItemType";
			// Definitionen des Objektes
			internal const string OBJECT_TYPE = "VisualFrameworkStatusBarItemType";
			// Allgemeine Definitionen
			internal const bool OBJECTGROUP_SSO = false;		
			//--- Eigenschaft ID der Klasse VisualFrameworkStatusBarItemType---------------
			// da die interne Bezeichnung unter der die Eigenschaft in der Datenbank abgebildet hat,
			// von der Bezeichung die der Member im Code trägtabweichen darf,
			// werden die internen Namen entsprechend definiert
			//
			//Definition für alle generischen Basisroutinen
			//öffentliche Strings (Member und Property haben den selben Namen)
			internal const string MEMBER_ID = "ID";
			//private Strings (m_...) (Member und Property haben nicht den selben Namen)

			//--- Eigenschaft Name der Klasse VisualFrameworkStatusBarItemType---------------
			// da die interne Bezeichnung unter der die Eigenschaft in der Datenbank abgebildet hat,
			// von der Bezeichung die der Member im Code trägtabweichen darf,
			// werden die internen Namen entsprechend definiert
			//
			//Definition für alle generischen Basisroutinen
			//öffentliche Strings (Member und Property haben den selben Namen)
			internal const string MEMBER_NAME = "Name";
			//private Strings (m_...) (Member und Property haben nicht den selben Namen)

			//--- Eigenschaft Description der Klasse VisualFrameworkStatusBarItemType---------------
			// da die interne Bezeichnung unter der die Eigenschaft in der Datenbank abgebildet hat,
			// von der Bezeichung die der Member im Code trägtabweichen darf,
			// werden die internen Namen entsprechend definiert
			//
			//Definition für alle generischen Basisroutinen
			//öffentliche Strings (Member und Property haben den selben Namen)
			internal const string MEMBER_DESCRIPTION = "Description";
			//private Strings (m_...) (Member und Property haben nicht den selben Namen)

			//--- Eigenschaft Enum der Klasse VisualFrameworkStatusBarItemType---------------
			// da die interne Bezeichnung unter der die Eigenschaft in der Datenbank abgebildet hat,
			// von der Bezeichung die der Member im Code trägtabweichen darf,
			// werden die internen Namen entsprechend definiert
			//
			//Definition für alle generischen Basisroutinen
			//öffentliche Strings (Member und Property haben den selben Namen)
			internal const string MEMBER_ENUM = "Enum";
			//private Strings (m_...) (Member und Property haben nicht den selben Namen)

		#endregion

		#region statische Methoden der Eigenschaften

			public static string Property_ID 
			{
				// The Property_ getters return the column names used in filters and DataMembers.
				get { return VisualFrameworkStatusBarItemType.MEMBER_ID; }
			}


			public static string Property_Name 
			{
				get { return VisualFrameworkStatusBarItemType.MEMBER_NAME; }
			}


			public static string Property_Description 
			{
				get { return VisualFrameworkStatusBarItemType.MEMBER_DESCRIPTION; }
			}


			public static string Property_Enum 
			{
				get { return VisualFrameworkStatusBarItemType.MEMBER_ENUM; }
			}

		/// <summary>
		/// Lists the columns written back to the database; a property left out here is neither
		/// loaded by name nor saved.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			// Die Liste der in den Datenbank gespiegelten Properties zurückgegeben. 
			StringCollection dataMembers = new StringCollection();
		
			dataMembers.Add(MEMBER_ID);
			dataMembers.Add(MEMBER_NAME);
			dataMembers.Add(MEMBER_DESCRIPTION);
			dataMembers.Add(MEMBER_ENUM);

			return dataMembers;
		}

		/// <summary>
		/// Starts as String.Empty, not null, so IdentificationName never returns null before a
		/// load.
		/// </summary>
		private string m_Name = String.Empty;

		#endregion

		protected internal VisualFrameworkStatusBarItemType(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		#region Überschreibung der Pflichtmethoden für diese Klasse
		public override Guid Identification()
		{
			return m_ID;
		}

		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		}

		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		} 

		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		} 

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static new string ObjectName()
		{
			return "VisualFrameworkStatusBarItemType";
		}
		#endregion

		/// <summary>
		/// There are no child collections; the empty-Guid check returns early for new objects.
		/// </summary>
		protected  override void RefreshCollections()
		{
			// Referenzen zu den bereit gestellten Collections löschen
			if(m_ID==Guid.Empty)
			{
				// neue Objekte haben noch keine Guid
				return ;
			}
		}
		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Resets the fields to the same defaults a new object has; Description goes back to null,
		/// Name to empty.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_Name = String.Empty;
			m_Description = null;
			m_Enum = 0;
		}
		internal override bool SupportLazyLoading()
		{
			return false;
		}

		internal override void RefreshMember(DataRow dr)
		{

			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			// The cast throws InvalidCastException on a DBNull name, so the Name column must not
			// be null.
			m_Name = (string)dr[MEMBER_NAME];
			// A DBNull Description becomes null, and UpdateMember writes that null back.
			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
			// Convert.ToInt32 throws on DBNull, so Enum must hold a value.
			m_Enum = Convert.ToInt32(dr[MEMBER_ENUM]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// IndexOf returns -1 for a missing column, and indexing with -1 throws, so the table
			// must contain all four columns.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID; 
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name; 
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description; 
			arr[dt.Columns.IndexOf(MEMBER_ENUM)] = m_Enum; 
		}
	
		protected override void UpdateMemberFinished()
		{
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (IsValid)
			{
			}
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		/// <summary>
		/// Saves only valid objects that are new or checked out; with no child collections,
		/// recursive has no effect.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid) 
			{
				if (IsCheckedout || IsNew)	
				{
					if(! Update(throwException)) return false;
				}
			}
			return true;
		}

		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public VisualFrameworkStatusBarItemTypes Parent
		{
			get
			{
				OnAccess();
				return (VisualFrameworkStatusBarItemTypes)m_Parent;
			}
		}
		

		/// <include file='doc/SetterTexts.xml' path='Docu/Code/SetterException[@name="ModelStatusBarItemType"]/*' />	


		public string Name
		{
			get 
			{
				OnAccess(); 
				return m_Name;
			}
			set					// String
			{
				// The member is refreshed before a change only when the root allows it, so an
				// unloaded object is not overwritten with stale data.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess(); 
				}
				// When CanChange refuses, the value is dropped and SetChanged is not called.
				if (CanChange(true))
				{
					m_Name = value; 
					SetChanged();
				}
			}
		}


		public string Description
		{
			get 
			{
				OnAccess(); 
				return m_Description;
			}
			set					// String
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess(); 
				}
				if (CanChange(true))
				{
					m_Description = value; 
					SetChanged();
				}
			}
		}


		public int Enum
		{
			get 
			{
				OnAccess(); 
				return m_Enum;
			}
			set					// int
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess(); 
				}
				if (CanChange(true))
				{
					m_Enum = value; 
					SetChanged();
				}
			}
		}


		//--- Member ID der Klasse VisualFrameworkStatusBarItemType---------------
		private Guid m_ID;
		//--- Member Description der Klasse VisualFrameworkStatusBarItemType---------------
		private string m_Description;
		//--- Member Enum der Klasse VisualFrameworkStatusBarItemType---------------
		private int m_Enum;

		#region statische Enumerationshilfsroutinen

		/// <summary>
		/// Returns Guid.Empty if the enum value has no EnumMetaIdentificationAttribute or is not a
		/// named member.
		/// </summary>
		public static Guid GetEnumID(EVisualFrameworkStatusBarItemType enumKey)
		{
			Guid result = System.Guid.Empty;
			System.Type enumType = enumKey.GetType();
			System.Reflection.FieldInfo fiEnumValue = enumType.GetField(enumKey.ToString(),System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static);
			if (fiEnumValue != null)
			{
				object[] myAttribute = fiEnumValue.GetCustomAttributes(false);
				for (int i = 0; i < myAttribute.Length; i++)
				{
					// Matches the exact type only; a subclass of the attribute is ignored.
					if (myAttribute[i].GetType() == typeof(EnumMetaIdentificationAttribute)) 
					{
						// The attribute's ID must be Guid text, or new Guid throws.
						result = new Guid(((EnumMetaIdentificationAttribute)myAttribute[i]).ID);
						break;
					}
				}
			}
			return result;
		}

		#endregion
	}
}
