using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Base object for ModelCubeRule Data Object.
	/// </summary>
	public class ModelCubeRule : DataObjectBase
	{
		#region Class Constants
		/// <summary>
		/// CLASSNAME, OBJECT_TYPE, ObjectType() and ObjectName() carry the same literal; keep them
		/// in step.
		/// </summary>
		internal const string CLASSNAME = "ModelCubeRule";
		internal const string OBJECT_TYPE = "ModelCubeRule";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODELCUBE = "IDModelCube";
		internal const string MEMBER_IDMODELRULE = "IDModelRule";
		internal const string MEMBER_ORDINAL = "Ordinal";
		#endregion

		#region Class Properties
		// Properties are just like strongly typed constants
		/// <summary>
		/// ID. PrimaryKey member
		/// </summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}
		/// <summary>
		/// IDModelCube
		/// </summary>
		public static string Property_IDModelCube
		{
			get { return MEMBER_IDMODELCUBE; }
		}
		/// <summary>
		/// IDModelRule
		/// </summary>
		public static string Property_IDModelRule
		{
			get { return MEMBER_IDMODELRULE; }
		}
		/// <summary>
		/// Ordinal
		/// </summary>
		public static string Property_Ordinal
		{
			get { return MEMBER_ORDINAL; }
		}
		#endregion

		#region DataMembers
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			StringCollection retValue = new StringCollection();

			// Add all datamembers to collection
			retValue.Add(MEMBER_ID);
			retValue.Add(MEMBER_IDMODELCUBE);
			retValue.Add(MEMBER_IDMODELRULE);
			retValue.Add(MEMBER_ORDINAL);
			
			return retValue;
		}
		#endregion

		#region Members
		// Declaration of member variable
		private System.Guid m_ID;
		/// <summary>
		/// Both links are required: the ModelCube and ModelRule getters throw when their ID is
		/// Empty, and setters reject null.
		/// </summary>
		private System.Guid m_IDModelCube;
		private System.Guid m_IDModelRule;
		/// <summary>
		/// Sort position of the rule within the cube; cleared to 0 and never validated here.
		/// </summary>
		private int m_Ordinal;
		#endregion

		#region Base Constructor
		// Constructor
		/// <summary>
		/// ModelCubeRule Constructor
		/// DO NOT USE THIS TO CREATE A NEW ModelCubeRule.
		///  Use method CreateModelCubeRule() from Advance object instead.
		/// </summary>
		protected internal ModelCubeRule(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
			
		}
		#endregion

		#region BaseOverride
		/// <summary>
		/// Returns ID (Guid)
		/// </summary>
		public override System.Guid Identification()
		{
			return m_ID;
		}
		
		internal override void Identification(System.Guid ID)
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

		// multiple parent allowed
		internal override bool MultipleParentType()
		{
			return true;
		}
		
		/// <summary>
		/// Returns Name
		/// <para>None type returns Empty</para>
		/// </summary>
		public override string IdentificationName()
		{
			// Unamed type return EMPTY
			return String.Empty;
		}
		
		/// <summary>
		/// Returns ObjectType name
		/// </summary>
		public override string ObjectType()
		{
			return "ModelCubeRule";
		}
		
		/// <summary>
		/// Returns "ModelCubeRule"
		/// </summary>
		public static string ObjectName()
		{
			return "ModelCubeRule";
		}
		
		/// <summary>
		/// Called by Refresh() to refresh child collections
		/// </summary>
		protected override void RefreshCollections()
		{
			// Overwrite if needed
			if (ID != System.Guid.Empty)
			{
			}
		}
		
		/// <summary>
		/// Make object name as unique if needed
		/// </summary>
		protected override bool MakeNameUnique()
		{
			return false;
		}
		
		/// <summary>
		/// Called by base.Clear() to set all members to their default value
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();  // MUST CALL BASE.CLEAR() FIRST

			// Clear all the values
			m_IDModelCube = System.Guid.Empty;
			m_IDModelRule = System.Guid.Empty;
			m_Ordinal = 0;
				
		}
		#endregion

		#region BaseImplement
		internal override bool SupportLazyLoading()
		{			
			// Overwrite if object support Lazy Loading
			return false;
		}

		/// <summary>
		/// Database values assignment to members.
		/// Called by Refresh(DataRow dr)
		/// <param name="dr">DataRow contain values</param>
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// No DBNull checks: all four columns must hold values, as Convert.ToInt32 on DBNull
			// throws.
			m_ID = dr[MEMBER_ID].ToString().ToGuid();
			m_IDModelCube = dr[MEMBER_IDMODELCUBE].ToString().ToGuid();
			m_IDModelRule = dr[MEMBER_IDMODELRULE].ToString().ToGuid();
			m_Ordinal = Convert.ToInt32(dr[MEMBER_ORDINAL]);

		}
		
		/// <summary>
		/// DataRow value assignment from members.
		/// Called by Update().
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELCUBE)] = m_IDModelCube;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELRULE)] = m_IDModelRule;
			arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = m_Ordinal;
		}
		
		/// <summary>
		/// Called after Update() completed
		/// </summary>
		protected override void UpdateMemberFinished()
		{			
		}

		/// <summary>
		/// Only called when support LazyLoading
		/// </summary>
		protected override void LoadLazy(System.Data.DataRow dr,bool refresh)
		{
			if(!IsValid) return;
		}

		/// <summary>
		/// Only called when support LazyLoading
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		
		/// <summary>
		/// Has no child collections; only this object is saved, and only when checked out or new.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// reload as valid/new data object need to be saved
			if(IsValid)
			{
				// Update this object as it has changed
				if(IsCheckedout || IsNew)
				{
					if(!this.Update(throwException)) return false;
				}
			}

			return true;
		}
		#endregion

		#region Properties
		/// <summary>
		/// ID
		/// Data Type = System.Guid
		/// </summary>
		public System.Guid ID
		{
			get
			{
				// This member is the ObjectID
				return m_ID;
			}
		}
		
		/// <summary>
		/// Parent
		/// Type ModelCubeRules
		/// </summary>
		public ModelCubeRules Parent
		{
			get
			{
				OnAccess();
				
                return (ModelCubeRules)m_Parent;
				
			}
		}
		
		/// <summary>
		/// History Objcet
		/// Type ModelCubeRuleHistories
		/// </summary>
		public ModelCubeRuleHistories History
		{
			get
			{
				return Root().Factory.CreateModelCubeRuleHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// Internal member. No access control.
		/// </summary>
		public System.Guid ModelCubeID
		{
			// Bypasses OnAccess and CanChange, so a write here is not marked changed and is not
			// saved unless another setter marks it.
			get{return m_IDModelCube;}
			internal set{m_IDModelCube = value;}
		}

		/// <summary>
		/// ModelCube parent object. Only valid if ModelCubeRule instance created outside of object hierarchy. 
		/// GUID instance referenced by member ModelCube. Retrieved when reference to ModelCube is needed.
		/// <para>Type is ModelCube</para>
		/// </summary>
		public ModelCube ModelCube
		{
			get
			{
				// No OnAccess call, so the ID used is whatever is currently loaded.
				if(m_IDModelCube != System.Guid.Empty)
				{
					// The cache is tried first; on a miss a one-row collection is loaded by the
					// upper-cased ID.
					ITreeBase obj = this.Root().Cache.GetObject(m_IDModelCube);
					if(obj is ModelCube) return (ModelCube)obj;
					ModelCubes objs = this.Root().Factory.CreateModelCubes(null, IsReadOnly);
					objs.Init(WC_PREFIX + "ID='" + m_IDModelCube.ToString().ToUpper() + "'");
					return objs[m_IDModelCube];
				}
				else
				{
					throw new EmptyMemberPropertyException(ObjectType(),Identification(),"ModelCube");
				}
			}
			set
			{
				// if AllowSetterToRefreshMember we will overwrites all members with results from EDI indexer
				if(Root().AllowSetterToRefreshMember) OnAccess();

				if(CanChange(true))
				{
					if(value != null)
					{
						// Both objects must share the same root; a link across roots raises
						// instead of storing a foreign ID.
						if(this.Root() == value.Root())
							m_IDModelCube = value.Identification();
						else
							throw new InconsistentMemberPropertyException(
								InconsistentMemberPropertyException.Property.Root,
								ObjectType(), this.Root().CosID, value.Root().CosID);
					}
					else
					{
						// member is not nullable - complain
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException("ModelCube");
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Internal member. No access control.
		/// </summary>
		public System.Guid ModelRuleID
		{
			get{return m_IDModelRule;}
			internal set{m_IDModelRule = value;}
		}

		/// <summary>
		/// ModelRule parent object. Only valid if ModelCubeRule instance created outside of object hierarchy. 
		/// GUID instance referenced by member ModelRule. Retrieved when reference to ModelRule is needed.
		/// <para>Type is ModelRule</para>
		/// </summary>
		public ModelRule ModelRule
		{
			get
			{
				// Empty means not yet assigned; reading throws rather than returning null, because
				// the link is mandatory.
				if(m_IDModelRule != System.Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDModelRule);
					if(obj is ModelRule) return (ModelRule)obj;
					ModelRules objs = this.Root().Factory.CreateModelRules(null, IsReadOnly);
					objs.Init(WC_PREFIX + "ID='" + m_IDModelRule.ToString().ToUpper() + "'");
					return objs[m_IDModelRule];
				}
				else
				{
					throw new EmptyMemberPropertyException(ObjectType(),Identification(),"ModelRule");
				}
			}
			set
			{
				// if AllowSetterToRefreshMember we will overwrites all members with results from EDI indexer
				if(Root().AllowSetterToRefreshMember) OnAccess();

				if(CanChange(true))
				{
					if(value != null)
					{
						// Same root is required, as for ModelCube, so the stored ID always
						// resolves within this tree.
						if(this.Root() == value.Root())
							m_IDModelRule = value.Identification();
						else
							throw new InconsistentMemberPropertyException(
								InconsistentMemberPropertyException.Property.Root,
								ObjectType(), this.Root().CosID, value.Root().CosID);
					}
					else
					{
						// member is not nullable - complain
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException("ModelRule");
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Ordinal
		/// Data Type = System.Int32
		/// </summary>
		public int Ordinal
		{
			get
			{
				OnAccess();
				return m_Ordinal;
			}
			set
			{
				// if AllowSetterToRefreshMember we will overwrites all members with results from EDI indexer
				if(Root().AllowSetterToRefreshMember) OnAccess();

				// Any int is accepted, including negative or duplicate values within one cube.
				if(CanChange(true))
				{
					m_Ordinal = value;
					SetChanged();
				}
			}
		}
		#endregion
	}
}
