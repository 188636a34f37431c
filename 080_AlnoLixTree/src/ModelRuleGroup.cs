/*
 * Represents one rule group row with its model ID, name, description, nullable ordinal and
 * optional parent group ID. It also owns two child collections, sub-groups and rules, which are
 * created on first access. RefreshMember copies every column eagerly, so the lazy-loading hooks
 * have nothing to load. UpdateMember maps a null ordinal and an empty parent ID to DBNull.
 * UpdateWithChildCollections saves the group before cascading to whichever child collections
 * already exist.
 */
using System;
using System.Collections.Specialized;
using AlnoLix.Tools;
using AlnoLix.Tools.Exceptions;
using System.Data;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{	
	/// <summary>
	/// 	ModelRuleGroup
	/// </summary>
	public class ModelRuleGroup : AlnoLix.Tree.DataObjectBase
	{
		#region Private Variables and Constructors

			internal const string CLASSNAME = "ModelRuleGroup";
			internal const string OBJECT_TYPE = "ModelRuleGroup";
			internal const bool OBJECTGROUP_SSO = false;

		#region Members
			internal const string MEMBER_ID = "ID";
			internal const string MEMBER_IDMODEL = "IDModel";
			internal const string MEMBER_NAME = "Name";
			internal const string MEMBER_DESCRIPTION = "Description";
			internal const string MEMBER_ORDINAL = "Ordinal";
			internal const string MEMBER_IDPARENTRULEGROUP = "IDParentRuleGroup";
		#endregion Members

		
			private System.Guid m_ID;
			private System.Guid m_IDModel;
			private string m_Name = string.Empty;
			private string m_Description;
			/// <summary>
			/// Clear and RefreshMember make it null with SetNull, and UpdateMember writes DBNull
			/// while it is Null.
			/// </summary>
			private AlnoLix.Tree.IntValue m_Ordinal = new AlnoLix.Tree.IntValue(AlnoLix.Tree.IntValue.DefaultValue,false);
			private System.Guid m_IDParentRuleGroup;
			/// <summary>
			/// Both child collections stay null until their property getters run; Clear drops them,
			/// so the next access rebuilds them.
			/// </summary>
			private AlnoLix.Tree.ModelRuleGroups m_ModelRuleGroups;
			private AlnoLix.Tree.ModelRules m_ModelRules;
		
	
			public static string Property_ID  
			{
				get { return MEMBER_ID; } 
			}

			
			public static string Property_IDModel  
			{
				get { return MEMBER_IDMODEL; } 
			}

			
			public static string Property_Name  
			{
				get { return MEMBER_NAME; } 
			}

			
			public static string Property_Description  
			{
				get { return MEMBER_DESCRIPTION; } 
			}

			
			public static string Property_Ordinal  
			{
				get { return MEMBER_ORDINAL; } 
			}

			
			public static string Property_IDParentRuleGroup  
			{
				get { return MEMBER_IDPARENTRULEGROUP; } 
			}

		
			internal override StringCollection DataMembers()
			{
				StringCollection data = new StringCollection();
				data.AddRange(new string[] {MEMBER_ID, MEMBER_IDMODEL, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ORDINAL, MEMBER_IDPARENTRULEGROUP});
				return data;
			}

			protected internal ModelRuleGroup(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
				return ModelRuleGroup.OBJECT_TYPE;
			}

			protected override void RefreshCollections()
			{
				// An object without an ID has no children to refresh; otherwise only collections
				// already created are refreshed, and nothing is built here.
				if (this.ID == System.Guid.Empty)
				{
					return;
				}


				if (m_ModelRuleGroups!= null)
				{
					m_ModelRuleGroups.ForceRefresh();
				}

				if (m_ModelRules!= null)
				{
					m_ModelRules.ForceRefresh();
				}

			}

			protected override bool MakeNameUnique()
			{
				return false;
			}

			protected internal override void Clear()
			{
				base.Clear ();
				
				this.m_IDModel = System.Guid.Empty;
				this.m_Name = string.Empty;
				this.m_Description = null;
				this.m_Ordinal.SetNull();
				this.m_IDParentRuleGroup = System.Guid.Empty;
				this.m_ModelRuleGroups = null;
				this.m_ModelRules = null;
			}

			/// <summary>
			/// False because every column is read in RefreshMember; LoadLazy therefore does
			/// nothing.
			/// </summary>
			internal override bool SupportLazyLoading() 
			{
				return false;
			}

			/// <summary>
			/// Name must be non-null in the row, because it is cast without a DBNull check.
			/// </summary>
			internal override void RefreshMember(DataRow dr)
			{
				this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
				this.m_IDModel = DWConvertion.ToGuid(dr[MEMBER_IDMODEL].ToString());
				this.m_Name = (string)dr[MEMBER_NAME];
				if (!(dr[MEMBER_DESCRIPTION] is DBNull))
				{
					this.m_Description = (string)dr[MEMBER_DESCRIPTION];
				}
				else
				{
					this.m_Description = null;
				}
				if (!(dr[MEMBER_ORDINAL] is DBNull))
				{
					this.m_Ordinal.Value = Convert.ToInt32(dr[MEMBER_ORDINAL]);
				}
				else
				{
					this.m_Ordinal.SetNull();
				}
				if (!(dr[MEMBER_IDPARENTRULEGROUP] is DBNull))
				{
					// A DBNull parent becomes Guid.Empty, which UpdateMember writes back as
					// DBNull, so a top-level group round-trips unchanged.
					this.m_IDParentRuleGroup = DWConvertion.ToGuid(dr[MEMBER_IDPARENTRULEGROUP].ToString());
				}
				else
				{
					this.m_IDParentRuleGroup = System.Guid.Empty;
				}
			}

			protected override void UpdateMember(DataTable dt, ref object[] arr)
			{
				arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
				arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = this.m_IDModel;
				arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
				arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
				if (this.m_Ordinal.Null)
				{
					arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = System.DBNull.Value;
				}
				else
				{
					arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = this.m_Ordinal.Value;
				}
				// Guid.Empty is the in-memory marker for "no parent group".
				if (this.m_IDParentRuleGroup == System.Guid.Empty)
				{
					arr[dt.Columns.IndexOf(MEMBER_IDPARENTRULEGROUP)] = System.DBNull.Value;
				}
				else
				{
					arr[dt.Columns.IndexOf(MEMBER_IDPARENTRULEGROUP)] = this.m_IDParentRuleGroup;
				}
			}

			protected override void UpdateMemberFinished()
			{

			}
			protected override void LoadLazy(DataRow dr, bool refresh)
			{


				if (this.IsValid)
				{
				}
				
			}

			protected override void FreeUnchangedLazyProperties(bool recursive)
			{


				// Has no lazy fields of its own; it only passes the unload request on to child
				// collections already created.
				if (recursive)
				{
					if (this.m_ModelRuleGroups!=null) this.m_ModelRuleGroups.UnloadLazyProperties(true);
					if (this.m_ModelRules!=null) this.m_ModelRules.UnloadLazyProperties(true);
				}
			}	
			internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
			{
				if (IsValid)
				{
					// The group is saved before its children: first itself, then its rules, then
					// its sub-groups. The first failure returns false and stops the rest.
					if (this.IsCheckedout || this.IsNew)
					{
						if (!Update(throwException))
							return false; // the update has failed. The object may not be saved in the database. Do not continue
					}
					// Children are saved only when recursive is true and the collection was
					// actually created; collections never touched are skipped.
					if (recursive && m_ModelRules != null)
					{
						if (!m_ModelRules.UpdateChilds(recursive, throwException))
							return false;
					}
					if (recursive && m_ModelRuleGroups != null)
					{
						if (!m_ModelRuleGroups.UpdateChilds(recursive, throwException))
							return false;
					}
				}
				return true;
			}
		#endregion Base Properties and Methods		
			
		#region Properties of the ModelRuleGroup

			
			public System.Guid ID 
			{
				get 
				{
					return this.m_ID;
				}
			}
			
			
			public AlnoLix.Tree.ModelRuleGroups Parent 
			{
				get 
				{
					this.OnAccess();
					return (AlnoLix.Tree.ModelRuleGroups)this.m_Parent;
				}
			}
            /// <summary>
            /// A new history collection is built on every read.
            /// </summary>
            public AlnoLix.Tree.ModelRuleGroupHistories History
            {
                get
                {
                    return this.Root().Factory.CreateModelRuleGroupHistories(this.Root(), this);
                }
            }

			
			public System.Guid IDModel 
			{
				get 
				{
					this.OnAccess();
					return this.m_IDModel;
				}
				set 
				{
					if (this.Root().AllowSetterToRefreshMember) 
					{
						this.OnAccess();
					}
					if (this.CanChange(true))
					{
						this.m_IDModel = value;
						this.SetChanged();
					}
				}
			}
			 
			
			/// <summary>
			/// Returns null for an empty model ID. Otherwise it uses the cached object when it is a
			/// Model, else builds a collection filtered on the upper-case ID and indexes it.
			/// </summary>
			virtual public AlnoLix.Tree.Model Model 
			{
				get 
				{
					if (this.m_IDModel != System.Guid.Empty)
					{
						ITreeBase existingObject = this.Root().Cache.GetObject(this.m_IDModel);
						if (existingObject is AlnoLix.Tree.Model)
						{
							return (AlnoLix.Tree.Model)existingObject;
						}
						else
						{
							AlnoLix.Tree.Models allObjects = this.Root().Factory.CreateModels(null,this.IsReadOnly);
							allObjects.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDModel.ToString().ToUpper() + "'");
							return allObjects[m_IDModel];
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
			
			
			public AlnoLix.Tree.IntValue Ordinal 
			{
				get 
				{
					this.OnAccess();
					return this.m_Ordinal;
				}
				set 
				{
					if (this.Root().AllowSetterToRefreshMember) 
					{
						this.OnAccess();
					}
					if (this.CanChange(true))
					{
						// The whole IntValue instance is replaced, and this setter is what marks
						// the object as changed.
						this.m_Ordinal = value;
						this.SetChanged();
					}
				}
			}
			
			
			public System.Guid IDParentRuleGroup 
			{
				get 
				{
					this.OnAccess();
					return this.m_IDParentRuleGroup;
				}
				set 
				{
					if (this.Root().AllowSetterToRefreshMember) 
					{
						this.OnAccess();
					}
					if (this.CanChange(true))
					{
						this.m_IDParentRuleGroup = value;
						this.SetChanged();
					}
				}
			}
			 
			
			/// <summary>
			/// Holds the groups whose IDParentRuleGroup equals this group's ID. It is built once,
			/// on first read, and passes !IsNew as Init's second argument. It stays null while the
			/// ID is empty.
			/// </summary>
			virtual public AlnoLix.Tree.ModelRuleGroups ModelRuleGroups 
			{
				get 
				{
					if(m_ModelRuleGroups == null && Identification() != System.Guid.Empty)
					{
						m_ModelRuleGroups = this.Root().Factory.CreateModelRuleGroups(this,this.IsReadOnly);
						m_ModelRuleGroups.Init(DataObjectBase.WC_PREFIX + "IDParentRuleGroup='" + Identification().ToString().ToUpper() + "'", !IsNew);
						
					}
					return m_ModelRuleGroups;
				}
			}
			 
			
			/// <summary>
			/// Holds the rules whose IDModelRuleGroup equals this group's ID. It is built and
			/// cached on first read, like ModelRuleGroups, and stays null for an empty ID.
			/// </summary>
			virtual public AlnoLix.Tree.ModelRules ModelRules 
			{
				get 
				{
					if(m_ModelRules == null && Identification() != System.Guid.Empty)
					{
						m_ModelRules = this.Root().Factory.CreateModelRules(this,this.IsReadOnly);
						m_ModelRules.Init(DataObjectBase.WC_PREFIX + "IDModelRuleGroup='" + Identification().ToString().ToUpper() + "'", !IsNew);
						
					}
					return m_ModelRules;
				}
			}
		#endregion Object Properties
	}
}
