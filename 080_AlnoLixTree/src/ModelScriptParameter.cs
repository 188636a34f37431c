/*
 * Maps one database row to a script-parameter object with a parent script ID, a name, a
 * description and a value, and writes those fields back for saving. RefreshMember copies the row's
 * columns into the private fields, and UpdateMember writes the fields into a row array using the
 * column names in DataMembers. The public getters call OnAccess before returning a field. Each
 * setter runs OnAccess only when the root allows it, then stores the value and marks the object
 * changed only if CanChange(true) approves. History and ModelScript are not stored: they are
 * rebuilt through the root's factory, cache or a query each time they are read.
 */
using System;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;
using System.Collections.Specialized;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// 模型指令參數
	/// </summary>
	public class ModelScriptParameter : DataObjectBase
	{
		/// <summary>
		/// Type identity constants: ObjectType and ObjectName return OBJECT_TYPE, and IsSsoMember
		/// returns OBJECTGROUP_SSO, so this object reports false there.
		/// </summary>
		internal const string CLASSNAME = "ModelScriptParameter";
		internal const string OBJECT_TYPE = "ModelScriptParameter";
		internal const bool OBJECTGROUP_SSO = false;

				/// <summary>
				/// Column names shared by DataMembers, RefreshMember, UpdateMember and the static
				/// Property_ accessors, so renaming one changes the column read and written in
				/// every place.
				/// </summary>
				internal const string MEMBER_ID = "ID";
								internal const string MEMBER_IDMODELSCRIPT = "IDModelScript";
								internal const string MEMBER_NAME = "Name";
								internal const string MEMBER_DESCRIPTION = "Description";
								internal const string MEMBER_VALUE = "Value";
								


		/// <summary>
		/// Identity value, assigned by Identification(Guid) or by RefreshMember and read by
		/// Identification() and the ID property without any OnAccess call.
		/// </summary>
		private Guid m_ID;
		
		/// <summary>
		/// 屬性名稱：ID
		/// 屬性類型：Guid
		/// 屬性長度：128
		/// 屬性說明：
		/// </summary>
		public static string Property_ID
		{
			get { return ModelScriptParameter.MEMBER_ID; }
		}

		private Guid m_IDModelScript;

		/// <summary>
		/// 屬性名稱：IDModelScript
		/// 屬性類型：模型指令
		/// 屬性長度：128
		/// 屬性說明：
		/// </summary>
		public static string Property_IDModelScript
		{
			get { return ModelScriptParameter.MEMBER_IDMODELSCRIPT; }
		}
		private string m_Name = string.Empty;

		/// <summary>
		/// 屬性名稱：Name
		/// 屬性類型：String
		/// 屬性長度：256
		/// 屬性說明：
		/// </summary>
		public static string Property_Name
		{
			get { return ModelScriptParameter.MEMBER_NAME; }
		}

		private string m_Description;
		/// <summary>
		/// 屬性名稱：Description
		/// 屬性類型：String
		/// 屬性長度：256
		/// 屬性說明：
		/// </summary>
		public static string Property_Description
		{
			get { return ModelScriptParameter.MEMBER_DESCRIPTION; }
		}


		private string m_Value;
		/// <summary>
		/// 屬性名稱：Value
		/// 屬性類型：String
		/// 屬性長度：256
		/// 屬性說明：
		/// </summary>
		public static string Property_Value
		{
			get { return ModelScriptParameter.MEMBER_VALUE; }
		}


		/// <summary>
		/// Returns the five persisted column names in one fresh collection on every call, so
		/// callers may change the returned collection freely.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			return new StringCollection() { MEMBER_ID , MEMBER_IDMODELSCRIPT , MEMBER_NAME , MEMBER_DESCRIPTION , MEMBER_VALUE };
		}

		protected internal ModelScriptParameter( DataCollectionBase Parent , bool ReadOnly ):base( Parent , ReadOnly )
		{
		}
		
		public override Guid Identification()
		{
			return m_ID;
		}
		internal override void Identification( Guid ID )
		{
			m_ID = ID;
		}
		
		internal override string IdentificationColumn()
		{
			return ModelScriptParameter.MEMBER_ID;
		}

		internal override bool IsSsoMember()
		{
			return ModelScriptParameter.OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// Calls OnAccess before reading, so the name comes from loaded data, unlike
		/// Identification, which returns m_ID directly.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		
		protected override void RefreshCollections()
		{
			// With an empty ID there is nothing to refresh; otherwise the method also does
			// nothing, because this object owns no child collections.
			if ( ID == Guid.Empty )
				return;
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Resets every field except m_ID after base.Clear, with Name going to string.Empty and the
		/// nullable text fields to null, which matches the defaults the fields start with.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDModelScript = Guid.Empty;
			m_Name = string.Empty;
			m_Description = null;
			m_Value = null;
		}
		
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		/// <summary>
		/// Copies one row into the fields; lazy loading is declined, so this is where every member
		/// is read.
		/// </summary>
		internal override void RefreshMember( DataRow dr )
		{
			Guid g = DWConvertion.ToGuid( dr[ModelScriptParameter.MEMBER_ID].ToString() );
			m_ID = g;
							m_IDModelScript = DWConvertion.ToGuid( dr[ModelScriptParameter.MEMBER_IDMODELSCRIPT].ToString() );
							// Name is cast directly without a DBNull test, so the row must carry a
							// non-null Name, while Description and Value below turn DBNull into
							// null.
							m_Name = (string)dr[ModelScriptParameter.MEMBER_NAME];
							if ( ! ( dr[ModelScriptParameter.MEMBER_DESCRIPTION] is System.DBNull ) )
					m_Description = (string)dr[ModelScriptParameter.MEMBER_DESCRIPTION];
				else
					m_Description = null;
								if ( ! ( dr[ModelScriptParameter.MEMBER_VALUE] is System.DBNull ) )
					m_Value = (string)dr[ModelScriptParameter.MEMBER_VALUE];
				else
					m_Value = null;
						}
				
		/// <summary>
		/// Each member column must exist in dt, because IndexOf returns -1 for a missing name and
		/// indexing arr with -1 throws.
		/// </summary>
		protected override void UpdateMember( DataTable dt , ref object[] arr )
		{
			arr[dt.Columns.IndexOf(ModelScriptParameter.MEMBER_ID)] = m_ID;
							arr[dt.Columns.IndexOf(ModelScriptParameter.MEMBER_IDMODELSCRIPT)] = m_IDModelScript;
							arr[dt.Columns.IndexOf(ModelScriptParameter.MEMBER_NAME)] = m_Name;
							arr[dt.Columns.IndexOf(ModelScriptParameter.MEMBER_DESCRIPTION)] = m_Description;
							arr[dt.Columns.IndexOf(ModelScriptParameter.MEMBER_VALUE)] = m_Value;
						}
		
		protected override void UpdateMemberFinished()
		{
		}
		protected override void LoadLazy( DataRow dr , bool refresh )
		{
			if ( ! this.IsValid )
				return ;
		}
		protected override void FreeUnchangedLazyProperties( bool recursive )
		{
				}

		/// <summary>
		/// Saves this object only when it is valid and is either checked out or new; there are no
		/// child collections to save. It returns false only when Update fails without throwing, and
		/// true otherwise, including when nothing needed saving.
		/// </summary>
		internal override bool UpdateWithChildCollections( bool recursive , bool throwException )
		{
			if ( this.IsValid )
			{
				if ( this.IsCheckedout || this.IsNew )
				{
					if ( ! this.Update( throwException ) )
						return false;
				}
			}
			return true;
		}
		
		/// <summary>
		/// 取得這個物件的唯一ID
		/// </summary>
		public Guid ID
		{
			get{
				//為了支援資料在建立物件時即將ID提供不發生Exception的情況，ID不做OnAccess動作
				return m_ID;
			}
		}
		/// <summary>
		/// Returns the owning collection cast to ModelScriptParameters after OnAccess; the cast
		/// throws if the parent is of another collection type.
		/// </summary>
		public ModelScriptParameters Parent
		{
			get{ 
				OnAccess();
				return (ModelScriptParameters)m_Parent;
			}
		}

		/// <summary>
		/// Builds a new history collection through the root's factory on every read, so repeated
		/// reads do not share one instance.
		/// </summary>
		public ModelScriptParameterHistories History
		{
			get{
				return Root().Factory.CreateModelScriptParameterHistories( this.Root() , this );
			}

		}

				public Guid IDModelScript
		{
			get{
				OnAccess();
				return m_IDModelScript;
			}
			// The setter pattern is the same for every property: load first when
			// AllowSetterToRefreshMember is set, then assign and call SetChanged only if
			// CanChange(true) allows it. Assigning the current value still marks the object
			// changed.
			set{
				if( this.Root().AllowSetterToRefreshMember )
					OnAccess();

				//先檢查是否充許改變 ID
				if ( CanChange( true ) )
				{
					m_IDModelScript = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// ModelScript 於被呼叫時，即讀取相對應之 ModelScript 物件
		/// </summary>
		public ModelScript ModelScript
		{
			get
			{
				// Reads the field directly without OnAccess, so an object not yet loaded still has
				// Guid.Empty here and the getter returns null.
				if ( this.m_IDModelScript != Guid.Empty )
				{
					// The root cache is tried first, so an already loaded script is returned
					// without a query.
					ITreeBase iTreeBase = this.Root().Cache.GetObject( this.m_IDModelScript );
					if ( iTreeBase is ModelScript )
						return (ModelScript)iTreeBase;
					else
					{
						// On a cache miss, a parentless ModelScripts collection with the same
						// read-only flag is loaded with a where clause on the upper-case GUID
						// text, for example ID='0A1B...'.
						ModelScripts parents = this.Root().Factory.CreateModelScripts( null , IsReadOnly );
						parents.Init( DataObjectBase.WC_PREFIX + "ID='" + this.m_IDModelScript.ToString().ToUpper() + "'" );
						// The Guid indexer returns null for a missing row, or throws when the
						// root's IndexerThrowsException is set.
						return parents[this.m_IDModelScript];
					}
				}
				else
				return null;
			}
		}

				public string Name
		{
			get{
				OnAccess();
				return m_Name;
			}
			set{
				if( this.Root().AllowSetterToRefreshMember )
					OnAccess();

				//先檢查是否充許改變 Name
				if ( CanChange( true ) )
				{
					m_Name = value;
					SetChanged();
				}
			}
		}

				public string Description
		{
			get{
				OnAccess();
				return m_Description;
			}
			set{
				if( this.Root().AllowSetterToRefreshMember )
					OnAccess();

				//先檢查是否充許改變 Description
				if ( CanChange( true ) )
				{
					m_Description = value;
					SetChanged();
				}
			}
		}

				public string Value
		{
			get{
				OnAccess();
				return m_Value;
			}
			set{
				if( this.Root().AllowSetterToRefreshMember )
					OnAccess();

				//先檢查是否充許改變 Value
				if ( CanChange( true ) )
				{
					m_Value = value;
					SetChanged();
				}
			}
		}

						
			
	}
}
