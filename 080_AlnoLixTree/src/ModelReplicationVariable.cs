/*
 * Maps one ModelReplicationVariable row to an object with an ID, the ID of its variable set, a
 * name, a description and a Value. RefreshMember copies every column except Value from a DataRow.
 * Value is read on demand through LoadLazy and dropped again by FreeUnchangedLazyProperties while
 * it is unchanged. UpdateMember writes all five columns back into a row array, loading Value first
 * so it is never written as an unloaded null. Each setter passes through CanChange and SetChanged
 * before the stored field changes.
 */
using System;
using System.Collections.Specialized;
using AlnoLix.Tools;
using System.Data;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{	
	/// <summary>
	/// 	ModelReplicationVariable
	/// </summary>
	public class ModelReplicationVariable : AlnoLix.Tree.DataObjectBase
	{
		#region Private Variables and Constructors

			internal const string CLASSNAME = "ModelReplicationVariable";
			internal const string OBJECT_TYPE = "ModelReplicationVariable";
			internal const bool OBJECTGROUP_SSO = false;

		#region Members
			/// <summary>
			/// These column names key both the DataRow reads in RefreshMember and the DataTable
			/// column positions in UpdateMember, and the Property_* accessors hand them out
			/// unchanged.
			/// </summary>
			internal const string MEMBER_ID = "ID";
			internal const string MEMBER_IDREPLICATIONVARIABLESET = "IDReplicationVariableSet";
			internal const string MEMBER_NAME = "Name";
			internal const string MEMBER_DESCRIPTION = "Description";
			internal const string MEMBER_VALUE = "Value";
		#endregion Members

		
			private System.Guid m_ID;
			private System.Guid m_IDReplicationVariableSet;
			/// <summary>
			/// Name starts as an empty string and Clear resets it to empty, while Description and
			/// Value go back to null.
			/// </summary>
			private string m_Name = string.Empty;
			private string m_Description;
			private string m_Value;
		
			
        /// <summary>
        /// True once m_Value holds either the column read by LoadLazy or a value assigned through
        /// the setter; false means Value has not been read yet.
        /// </summary>
        private bool m_Lazy_Value;
		
			/// <summary>
			/// Set only by the Value setter, so FreeUnchangedLazyProperties keeps an unsaved value;
			/// UpdateMemberFinished and LoadLazy clear it.
			/// </summary>
			private bool m_Changed_Value;
		
	
			public static string Property_ID  
			{
				get { return MEMBER_ID; } 
			}

			
			public static string Property_IDReplicationVariableSet  
			{
				get { return MEMBER_IDREPLICATIONVARIABLESET; } 
			}

			
			public static string Property_Name  
			{
				get { return MEMBER_NAME; } 
			}

			
			public static string Property_Description  
			{
				get { return MEMBER_DESCRIPTION; } 
			}

			
			public static string Property_Value  
			{
				get { return MEMBER_VALUE; } 
			}

		
			/// <summary>
			/// All five columns are listed, including Value, even though Value is loaded lazily
			/// rather than in RefreshMember.
			/// </summary>
			internal override StringCollection DataMembers()
			{
				StringCollection data = new StringCollection();
				data.AddRange(new string[] {MEMBER_ID, MEMBER_IDREPLICATIONVARIABLESET, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_VALUE});
				return data;
			}

			protected internal ModelReplicationVariable(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
			{
			}

		#endregion Private Variables and Constructors

		#region Base Properties and Methods

			public override System.Guid Identification()
			{
				return this.m_ID;
			}
			internal override void Identification(System.Guid ID)
			{
				this.m_ID = ID;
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
				this.OnAccess();
				return this.m_Name;
			}

			public override string ObjectType()
			{
				return OBJECT_TYPE;
			}

			public static string ObjectName()
			{
				return ModelReplicationVariable.OBJECT_TYPE;
			}

			protected override void RefreshCollections()
			{
				if (this.ID == System.Guid.Empty)
				{
					return;
				}

			}

			protected override bool MakeNameUnique()
			{
				return false;
			}

			protected internal override void Clear()
			{
				base.Clear ();
				
				this.m_IDReplicationVariableSet = System.Guid.Empty;
				this.m_Name = string.Empty;
				this.m_Description = null;
				this.m_Value = null;
				this.m_Lazy_Value = false;
				// Resetting both lazy flags means the next Value read goes back through
				// LoadLazyProperties.
				this.m_Changed_Value = false;
			}

			/// <summary>
			/// Returns true to match the lazy handling of Value in LoadLazy and
			/// FreeUnchangedLazyProperties.
			/// </summary>
			internal override bool SupportLazyLoading() 
			{
				return true;
			}

			/// <summary>
			/// Value is not read here; it arrives later through LoadLazy. Name is cast without a
			/// DBNull check, so the row must carry a non-null Name or the cast throws
			/// InvalidCastException.
			/// </summary>
			internal override void RefreshMember(DataRow dr)
			{
				this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
				this.m_IDReplicationVariableSet = DWConvertion.ToGuid(dr[MEMBER_IDREPLICATIONVARIABLESET].ToString());
				this.m_Name = (string)dr[MEMBER_NAME];
				if (!(dr[MEMBER_DESCRIPTION] is DBNull))
				{
					this.m_Description = (string)dr[MEMBER_DESCRIPTION];
				}
				else
				{
					this.m_Description = null;
				}
			}

			protected override void UpdateMember(DataTable dt, ref object[] arr)
			{
				// If Value was never loaded, m_Value is null, and writing it would overwrite the
				// stored value; loading it first keeps the column intact.
				if (!this.m_Lazy_Value && !LazyLoaded()) LoadLazyProperties(true);
				
				arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
				arr[dt.Columns.IndexOf(MEMBER_IDREPLICATIONVARIABLESET)] = this.m_IDReplicationVariableSet;
				arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
				arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
				arr[dt.Columns.IndexOf(MEMBER_VALUE)] = this.m_Value;
			}

			protected override void UpdateMemberFinished()
			{
				
				// After the row is written, the value no longer counts as unsaved, so
				// FreeUnchangedLazyProperties may drop it again.
				this.m_Changed_Value = false;
			}
			protected override void LoadLazy(DataRow dr, bool refresh)
			{
				
				

				if (this.IsValid)
				{
					// Equivalent to loading when nothing is loaded yet or when refresh is true.
					// For example, loaded with refresh false is skipped. A refresh also clears
					// m_Changed_Value, so an unsaved Value set through the setter is replaced by
					// the row's value.
					if (!this.m_Lazy_Value || (this.m_Lazy_Value && refresh != false))
					{
						if (!(dr[MEMBER_VALUE] is DBNull))
						{
							this.m_Value = (string)dr[MEMBER_VALUE];
						}
						else
						{
							this.m_Value = null;
						}
						this.m_Lazy_Value = true;
						this.m_Changed_Value = false;
					}
				}
				
			}

			protected override void FreeUnchangedLazyProperties(bool recursive)
			{
				
				

				// Only a loaded, unchanged Value is freed; recursive is unused because this type
				// owns no child collections.
				if (this.m_Lazy_Value && ! this.m_Changed_Value) 
				{
					this.m_Lazy_Value = false;
					this.m_Value = null;
				}
			}	
			/// <summary>
			/// Saves only when checked out or new; there are no child collections, so recursive has
			/// no effect.
			/// </summary>
			internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
			{
				if (IsValid)
				{
					if (this.IsCheckedout || this.IsNew)
					{
						if (!Update(throwException))
							return false; // the update has failed. The object may not be saved in the database. Do not continue
					}
				}
				return true;
			}
		#endregion Base Properties and Methods		
			
		#region Properties of the ModelReplicationVariable

			
			public System.Guid ID 
			{
				get 
				{
					return this.m_ID;
				}
			}
			
			
			public AlnoLix.Tree.ModelReplicationVariables Parent 
			{
				get 
				{
					this.OnAccess();
					return (AlnoLix.Tree.ModelReplicationVariables)this.m_Parent;
				}
			}
            /// <summary>
            /// A new history collection is built through the factory on every read; nothing is
            /// cached here.
            /// </summary>
            public AlnoLix.Tree.ModelReplicationVariableHistories History
            {
                get
                {
                    return this.Root().Factory.CreateModelReplicationVariableHistories(this.Root(), this);
                }
            }

			
			public System.Guid IDReplicationVariableSet 
			{
				get 
				{
					this.OnAccess();
					return this.m_IDReplicationVariableSet;
				}
				set 
				{
					// Setters call OnAccess only when the root allows it; CanChange(true) then
					// decides whether the field changes at all.
					if (this.Root().AllowSetterToRefreshMember) 
					{
						this.OnAccess();
					}
					if (this.CanChange(true))
					{
						this.m_IDReplicationVariableSet = value;
						this.SetChanged();
					}
				}
			}
			 
			
			/// <summary>
			/// Returns null for an empty ID. Otherwise it returns the object from the root cache if
			/// it is a ModelReplicationVariableSet; if not, it builds a fresh collection filtered
			/// on that ID in upper case and looks the ID up in it.
			/// </summary>
			virtual public AlnoLix.Tree.ModelReplicationVariableSet ReplicationVariableSet 
			{
				get 
				{
					if (this.m_IDReplicationVariableSet != System.Guid.Empty)
					{
						ITreeBase existingObject = this.Root().Cache.GetObject(this.m_IDReplicationVariableSet);
						if (existingObject is AlnoLix.Tree.ModelReplicationVariableSet)
						{
							return (AlnoLix.Tree.ModelReplicationVariableSet)existingObject;
						}
						else
						{
							AlnoLix.Tree.ModelReplicationVariableSets allObjects = this.Root().Factory.CreateModelReplicationVariableSets(null,this.IsReadOnly);
							allObjects.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDReplicationVariableSet.ToString().ToUpper() + "'");
							return allObjects[m_IDReplicationVariableSet];
						}
					}
					return null;
					}
			}
			
			
			public string Name 
			{
				get 
				{
					this.OnAccess();
					return this.m_Name;
				}
				set 
				{
					if (this.Root().AllowSetterToRefreshMember) 
					{
						this.OnAccess();
					}
					if (this.CanChange(true))
					{
						this.m_Name = value;
						this.SetChanged();
					}
				}
			}
			
			
			public string Description 
			{
				get 
				{
					this.OnAccess();
					return this.m_Description;
				}
				set 
				{
					if (this.Root().AllowSetterToRefreshMember) 
					{
						this.OnAccess();
					}
					if (this.CanChange(true))
					{
						this.m_Description = value;
						this.SetChanged();
					}
				}
			}
			
			
			public string Value 
			{
				get 
				{
					this.OnAccess();
					// Loads lazily only when neither this object's flag nor the base's LazyLoaded
					// reports Value as present.
					if (!this.m_Lazy_Value && ! LazyLoaded()) LoadLazyProperties(true);
					return this.m_Value;
				}
				set 
				{
					if (this.Root().AllowSetterToRefreshMember) 
					{
						this.OnAccess();
					}
					if (this.CanChange(true))
					{
						this.m_Value = value;
						// Marking Value both loaded and changed keeps the next read from reloading
						// it and keeps FreeUnchangedLazyProperties from discarding it before it is
						// saved.
						this.m_Lazy_Value = true;
						this.m_Changed_Value = true;
						this.SetChanged();
					}
				}
			}
		#endregion Object Properties
	}
}
